/*
 * Converts a line-based BASIC-style script file into VB.NET source and compiles it into a library
 * with the VB CodeDom compiler. SkriptKonvertieren reads five header numbers and the script lines,
 * splits compound lines in repeated passes, then rewrites each line: operator rewrites,
 * global-name references turned into vdf read and write calls, keyword and function swaps, and
 * undeclared variables collected into Dim lines. GeneriereSkriptText wraps the result in an
 * embedded template, include files and imports are merged in, and SkriptKompilieren compiles it
 * and maps error lines back. The static m_iSkriptStartZeile and DLL_List carry state from
 * conversion to compile, so a compile must follow the conversion that set them.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Windows.Forms;
using System.IO;
using System.CodeDom.Compiler;
using System.Reflection;
using System.Collections;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;


namespace ValvoTra
{
    /// <summary>
    /// The conversion methods are instance methods and share the rk counter of their object, while
    /// the compile step and the fields it reads are static. Because DLL_List and
    /// m_iSkriptStartZeile are static, every instance works on the same copies, and one conversion
    /// overwrites what another conversion left there before its compile has read it.
    /// </summary>
    public class Script_Converter
    {
        protected static string strSymbolOrdner;
        protected static string strNewPrjFolder;
        protected static string strLetzteFehlermeldung = "";
        protected static System.IO.FileStream fs = null;
        protected static Hashtable htSymbole = new Hashtable();
        protected static string m_LannetecPfad = "";
        protected static string m_strZielpfad = string.Empty;

        protected static bool m_FeldBNachXML = false;
        protected static bool m_TextANachXML = true;

        protected static int m_iMaxGrup = 8;
        protected static int m_iMaxPV = 256;
        /// <summary>
        /// Offset subtracted from a compiler error line to get the script-relative number shown in
        /// error messages. SkriptKonvertieren sets it before each compile to 26 plus one for each
        /// generated Dim line plus one for each import line, because those lines are placed in
        /// front of the converted text; the initial 27 only applies if a compile runs before any
        /// conversion.
        /// </summary>
        protected static int m_iSkriptStartZeile = 27;

        /// <summary>
        /// Reset to a one-element array at the start of each compile and re-created with one slot
        /// per compiler message, warnings included, whenever the compiler reports any.
        /// </summary>
        protected static string[] m_strScriptErrors;

        /// <summary>
        /// Assembly file names taken from 'assembly' lines of the script being converted.
        /// SkriptKonvertieren clears it at its start and fills it while converting;
        /// SkriptKompilieren then adds each name as a compiler reference, so the list has to come
        /// from the conversion of the same script that is being compiled.
        /// </summary>
        protected static System.Collections.ArrayList DLL_List = new System.Collections.ArrayList();

        /// <summary>
        /// Running count of converted entries, used as the number written by the line-number debug
        /// prefix. It is an instance field and SkriptKonvertieren never resets it, so a second
        /// conversion on the same object continues counting from where the first stopped.
        /// </summary>
        int rk = 0;

        public Script_Converter()
        {
        }

        /// <summary>
        /// Replaces every tab with a space and trims both ends, so leading indentation made of tabs
        /// is removed as well as spaces.
        /// </summary>
        private string pTrim(string  Instring)
        {
            string functionReturnValue = null;
            try
            {
                Instring = Strings.Replace(Instring, "\t", " ", 1, -1, CompareMethod.Binary);
                functionReturnValue = Strings.Trim(Instring.Trim());
            }
            catch (Exception)
            {
                // If either step throws, Instring is returned as it stands at that moment, which
                // is the tab-replaced text when only the trim step failed.
                functionReturnValue = Instring;
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Classifies the start of a file: 1 for the bytes 0xFF 0xFE, the UTF-16 little-endian byte
        /// order mark, 2 for 0xFF 0xFF, -1 when the first two bytes match neither but the third or
        /// fourth byte is zero, and 0 when the file does not exist, is shorter than two bytes, or
        /// matches none of these tests.
        /// </summary>
        private int IsScriptUniCode(string Filename)
        {
            if (System.IO.File.Exists(Filename))
            {
                FileStream fs = new FileStream(Filename, FileMode.Open, FileAccess.Read);

                if (fs.Length >= 2)
                {
                    // Five bytes are allocated and up to four are read; bytes the read leaves
                    // unfilled stay zero, so a two- or three-byte file that does not start with
                    // 0xFF has a zero at index 2 or 3 and yields -1.
                    Byte[] Bezeichner = new Byte[5];
                    fs.Read(Bezeichner, 0, 4);
                    fs.Close();
                    if ((Bezeichner[0] == 255 & Bezeichner[1] == 254))
                    {
                        return 1;
                    }
                    else if ((Bezeichner[0] == 255 & Bezeichner[1] == 255))
                    {
                        return 2;
                    }
                    else if ((Bezeichner[0] == 255 & Bezeichner[1] == 254))
                    {
                        return 3;
                    }
                    else if ((Bezeichner[0] == 255 & Bezeichner[1] == 254))
                    {
                        return 4;
                    }
                    else if ((Bezeichner[2] == 0 | Bezeichner[3] == 0))      // kann Unicode sein
                    {
                        return -1;
                    }
                }
                else
                {
                    fs.Close();
                }
                return 0;
            }
            return 0;
        }

        /// <summary>
        /// Converts the script file Quelldatei and compiles it to strZieldatei. Returns 0 with
        /// Ergebnis set to an empty string on success, but also 0 when an entry cannot be converted
        /// or names an unknown global (Ergebnis then holds a message naming the entry) and after
        /// the split-pass timeout box, where Ergebnis is left unchanged; returns -2 when compiling
        /// fails or an exception reaches the outer catch. Callers therefore have to look at
        /// Ergebnis, not only at the return value, to tell success from a conversion error.
        /// </summary>
        public int SkriptKonvertieren(string Quelldatei, string strZieldatei, ref string Ergebnis, bool temporär = false, bool ZeilenDebugModus = false)
        {
            int z = 0;
            int temp = 0;
            int temp2 = 0;
            int iAnfuehrung = 0;
            // Set when a colon split has happened, so the loop over a_Lines is left at once and a
            // new split pass starts over the changed list.
            bool bNewLine = false;

            GlobalFile.h_GlobalNames_Entry GNEntry = default(GlobalFile.h_GlobalNames_Entry);
            GlobalFile.h_GlobalNames_Entry GNEntryLeer = default(GlobalFile.h_GlobalNames_Entry);
            Vartyp PV_Variable = default(Vartyp);
            Vartyp PV_Suche = default(Vartyp);

            // Switched on by a 'debugmode=on comment. When set, the converted body before
            // templating is written next to the target under a name ending _OUTPUT_.txt,
            // _OUTPUT.txt or _ERROR_.txt, depending on whether the compile succeeded and which
            // host runs the code.
            bool debugMode = false;
            // Switched by 'linenr=on comments and by linenron and linenroff directive lines; while
            // set, each converted statement is preceded on its output line by code that records
            // its rk number.
            bool bo_dbgLineNr = false;
            try
            {
                // Calls a script may write without parentheses, as in 'vdf.writeint 1,2,3'. Each
                // name found in a line followed by a space has that space turned into '(' and a
                // ')' appended at the end of the line, and the write calls picked out by the
                // switch further down also get one argument wrapped in a type conversion. Names
                // are compared in lower case and the list is walked in order, once per line.
                string[] SkriptFunctions = {"vdf.WriteInt","vdf.WriteDInt","vdf.WriteReal","vdf.WriteBitB","vdf.WriteAscii",
                             "vdf.PvCopy","vdf.Array_Load","vdf.Array_Save","vdf.Array_Length","vdf.Array_Copy","vdf.WriteArray",
                             "vdf.WriteArrayItem","vdf.WriteArrayItemdint","vdf.WriteArrayItemreal","vdf.WriteArrayItemascii",
                             "calrozo.TabInit","calrozo.TabDelRow","calrozo.TabReadCel","calrozo.TabReadInfo","calrozo.TabAutoFormat","calrozo.TabAlign",
                             "calrozo.TabFont","calrozo.TabSetStyle","vdf.ReadDouble","vdf.WriteDouble","vdf.ReadQuad","vdf.WriteQuad",
                             "vdf.ReadWord","vdf.WriteWord","calrozo.WriteMsg","calrozo.WriteFattr","calrozo.Meldefenster","calrozo.Meldefensterclose",
                             "calrozo.RPrint","calrozo.Vkk32B_HL","calrozo.FCursor","calrozo.StartDirCheck","calrozo.HardCopy","calrozo.ChangePicture",
                             "calrozo.SaveUserLogin","calrozo.PrintText","calrozo.SetProtDBName","calrozo.TabWriteRow","calrozo.TabWriteCel",
                             "calrozo.TabCol","calrozo.TabRow", "calrozo.TabSetCursPos", "calrozo.TabGetCursPos", "calrozo.TabCelColor",
                             "calrozo.TabInsRow", "calrozo.ReadFText", "calrozo.GetMousePos", "calrozo.SetVkkStat", "calrozo.ScrUpdate",
                             "calrozo.SetFieldCurs", "calrozo.SetScrXWriteFlag", "calrozo.StartHtml", "calrozo.WriteFText","calrozo.DDE_Req",
                             "calrozo.GetAFL_Msg", "calrozo.CallDBRep", "calrozo.AktUserAdr", "calrozo.TabGetSelection", "calrozo.MediaExecute",
                             "calrozo.SClipbSetText", "calrozo.SClipbGetText", "calrozo.StartTimer", "calrozo.PulseTimer", "calrozo.StopTimer",
                             "calrozo.AppRun", "calrozo.ReStart", "calrozo.WriteSpMSG", "calrozo.GetFolder", "calrozo.SetFolder", "calrozo.WriteTextFile",
                             "calrozo.DeleteFile", "calrozo.WriteGlobBuffer", "calrozo.GetLocalTime", "calrozo.SetLocalTime", "calrozo.AppRunEnd",
                             "calrozo.SetRiName", "calrozo.SetUserName", "calrozo.SetUserRi", "calrozo.SetUserPW", "calrozo.DefUser",
                             "vdf.ReadGlobname", "vdf.WriteStatNR", "vdf.WriteDatber", "vdf.WriteWOoffs", "vdf.WriteWOanz",
                             "vdf.WriteModus", "vdf.WriteInterv", "vdf.WriteIntB", "vdf.Loadbuf", "vdf.Savebuf", "vdf.LoadExBuf",
                             "vdf.SaveExBuf", "vdf.SaveVdf", "vdf.WriteSiT", "vdf.WriteBin", "vdf.ReadBin", "vdf.LoadDosRez",
                             "vdf.Refresh", "debug.dprint", "debug.dcls", "calrozo.AktUserAdr", "calrozo.SaveUserlogin", "calrozo.PrintDocument","calrozo.LW_SetLineColor", "calrozo.LW_SetBGColor","calrozo.LW_SetGridColor" , "calrozo.LW_SetLineStyle", "calrozo.LW_SetLineMode", "calrozo.LW_SetValueCount", "calrozo.LW_SetLine", "calrozo.LW_SetLine", "calrozo.LW_SetLine", "calrozo.LW_SetXAxis", "calrozo.LW_SetXAxis", "calrozo.LW_SetXAxis", "calrozo.LW_SetFactor", "calrozo.LW_SetOffset", "calrozo.LW_SetGridSize", "calrozo.LW_SetLineScale", "calrozo.LW_SetXAxisScale", "calrozo.LW_SetXAxisStepping","calrozo.CopyFile","calrozo.MoveFile","calrozo.MoveFolder","calrozo.CopyFolder","calrozo.DeleteFolder","calrozo.CreateFolder", "calrozo.LW_Print","calrozo.LW_SetFilter", "calrozo.LW_LoadFile","calrozo.Write_CSV","calrozo.Write_XLSX", "calrozo.LW_Refresh","vdf.Real2Int","vdf.Dint2Int","calrozo.DB_SetCurrentRecordIndex"};

                // Read with Encoding.Default, the same decoding GetFileContent and
                // GeneriereSkriptText use for include files and for the template.
                StreamReader SR = new StreamReader(Quelldatei, System.Text.Encoding.Default);
                int iCounter;
                string InLine = string.Empty;

                int iSkriptLen;

                int iClassStart;
                int iClassLen;
                int iFunctionAnz;

                int iPaletteLen;

                // Names and inferred types, as Vartyp values, of variables that are assigned
                // without a Dim; each one becomes a 'Dim name As type' line in front of the
                // converted body.
                ArrayList a_VariablenMitTypen = new ArrayList();
                // Lowercased names already known, from Dim lines and from earlier inference, so
                // that inference declares a name at most once.
                ArrayList a_Variables = new ArrayList();
                // Script lines after the header, one entry per line. The split passes insert
                // entries, and the conversion loop turns each entry into exactly one output line.
                ArrayList a_Lines = new ArrayList();
                // Lowercased import lines; they are taken out of the body and placed before the
                // whole generated source after templating.
                ArrayList a_Imports = new ArrayList();
                // Lowercased file names from include lines; their contents replace the [@INCLUDE]
                // marker of the template.
                ArrayList a_Includes = new ArrayList();

                // DLL_List is static, so assembly names left by a previous conversion are dropped
                // before this script adds its own.
                if(DLL_List.Count>0)
                    DLL_List.Clear();

                string s;
                string Skript = string.Empty;

                // The first line is read and discarded; the next five hold the header numbers. A
                // missing or empty line counts as 0, while a non-numeric one makes Convert.ToInt32
                // throw into the outer catch, which shows a message box and returns -2.
                s = SR.ReadLine();
                s = SR.ReadLine();

                if (s == null || s.Length < 1)
                    s = "0";
                iSkriptLen = Convert.ToInt32(s);

                s = SR.ReadLine();

                if (s == null || s.Length < 1)
                    s = "0";
                iClassStart = Convert.ToInt32(s);

                s = SR.ReadLine();
                if (s == null || s.Length < 1)
                    s = "0";
                iClassLen = Convert.ToInt32(s);

                s = SR.ReadLine();
                if (s == null || s.Length < 1)
                    s = "0";
                iFunctionAnz = Convert.ToInt32(s);

                s = SR.ReadLine();
                if (s == null || s.Length < 1)
                    s = "0";
                // These five numbers are passed to GeneriereSkriptText in this order and fill its
                // placeholders; that method shows which number fills which placeholder.
                iPaletteLen = Convert.ToInt32(s);

                // iCounter starts at 5 after six lines have been read and is raised before each
                // test, so the seventh file line is counted as 6. Lines are kept from count 16 on,
                // which drops the ten file lines after the header and keeps everything from the
                // seventeenth file line.
                iCounter = 5;
                while (!SR.EndOfStream)
                {
                    InLine = SR.ReadLine();
                    iCounter = checked(iCounter + 1);

                    if (iCounter >= 16)
                    {

                        if (InLine == null)
                        {
                            a_Lines.Add("");
                        }
                        else if (InLine.Length > 0)
                        {
                            // NUL characters are removed from kept lines; an empty line is stored
                            // as an empty string so that entries stay one per kept file line.
                            a_Lines.Add(Strings.Replace(InLine, "\0", "", 1, -1, CompareMethod.Binary));
                        }
                        else
                        {
                            a_Lines.Add("");
                        }
                    }
                }

                SR.Close();

                long lMyCounterWorkaround;
                bool bWorkAround;

                // Split passes: each pass walks a_Lines, cuts comments, and at the first entry
                // that needs splitting inserts the new entries, sets bWorkAround and stops, so the
                // next pass starts again from the first entry over the changed list. The loop ends
                // after a pass that splits nothing.
                bWorkAround = true;

                // The timeout counts changes of the wall-clock second seen at the start of a pass,
                // not the passes themselves: a count above 10 needs eleven second boundaries,
                // roughly ten to eleven seconds of splitting, before the message box appears and 0
                // is returned.
                lMyCounterWorkaround = System.DateTime.Now.Second;
                int tries = 0;

                while (bWorkAround)
                {
                    bWorkAround = false;

                    if (lMyCounterWorkaround != System.DateTime.Now.Second)
                    {

                        lMyCounterWorkaround = System.DateTime.Now.Second;
                        tries = checked(tries + 1);
                        if (tries > 10)
                        {
                            Interaction.MsgBox("TIMEOUT ERROR COMPILING \r\n\r\n" + Quelldatei, MsgBoxStyle.Critical);
                            return 0;
                        }
                    }

                    // The count is taken once per pass; every insertion below is followed directly
                    // by a break, so the loop never continues with the stale count over a grown
                    // list.
                    int iLineCount = a_Lines.Count;
                    for (iCounter = 1; iCounter <= iLineCount; iCounter++)
                    {
                        // The entry is trimmed only for testing; the stored entry keeps its text
                        // unless one of the rules below writes a new value into it.
                        InLine = Conversions.ToString(a_Lines[checked(iCounter - 1)]).Trim();

                        if (InLine == null)
                            continue;

                        // Entries shorter than two characters pass through every split rule
                        // untouched.
                        if (InLine.Length >= 2)
                        {
                            // The comment cut below replaces the stored entry, so these markers
                            // are looked for while the whole line is still present. Once set,
                            // debugMode stays set for the rest of the conversion; bo_dbgLineNr can
                            // still be turned off later by a linenroff directive line.
                            if (debugMode == false && (Strings.InStr(1, InLine.ToLower(), "'debugmode=on", CompareMethod.Binary) > 0))
                            {
                                debugMode = true;
                            }
                            if (bo_dbgLineNr == false && (Strings.InStr(1, InLine.ToLower(), "'linenr=on", CompareMethod.Binary) > 0))
                            {
                                bo_dbgLineNr = true;
                            }

                            bool bLeereZeile = false;
                            // Comment cut: temp counts double quotes and drops back to 0 at two,
                            // so temp is 0 outside a literal. The first apostrophe met outside a
                            // literal ends the statement. Example: x = "it's" ' note keeps x =
                            // "it's", because the apostrophe inside the quotes is met while temp
                            // is 1.
                            for (int i = 1; i <= Strings.Len(InLine); i++)
                            {
                                if (Operators.CompareString(Strings.Mid(InLine, i, 1), "\"", false) == 0)
                                {
                                    temp = checked(temp + 1);
                                }

                                if (temp == 2)
                                {
                                    temp = 0;
                                }

                                if ((Operators.CompareString(Strings.Mid(InLine, i, 1), "'", false) == 0 & temp == 0))
                                {
                                    string s1 = " ";
                                    // An apostrophe in the first position leaves a single space,
                                    // so the entry stays in the list and the count of entries is
                                    // unchanged, but it is treated as empty.
                                    if (i > 1)
                                    {
                                        s1 = Strings.Left(InLine, checked(i - 1)).Trim();
                                    }
                                    // The cut text is written back so later passes and the
                                    // conversion loop never see the comment again.
                                    a_Lines[checked(iCounter - 1)] = s1;
                                    InLine = s1;
                                    if (s1.Trim().Length == 0)
                                    {
                                        bLeereZeile = true;
                                    }
                                    break;
                                }
                            }

                            if (bLeereZeile)
                                continue;

                            // Colon split: a colon outside quotes separates two statements. The
                            // part before it is inserted as a new entry and the part after it
                            // replaces the entry being split, so 'x = 1:y = 2' becomes the entries
                            // 'x = 1' and 'y = 2'; the right part is split again in a later pass
                            // if it holds more colons.
                            temp = 0;
                            bool bSplit = false;

                            for (int i = 1; i <= Strings.Len(InLine); i++)
                            {
                                if (Operators.CompareString(Strings.Mid(InLine, i, 1), "\"", false) == 0)
                                {
                                    temp = checked(temp + 1);
                                }

                                if (temp == 2)
                                {
                                    temp = 0;
                                }

                                if (temp == 1)
                                {
                                    //in einem String, dann Doppelpunkt nicht auseinandernehmen
                                    bSplit = false;
                                }

                                if ((Operators.CompareString(Strings.Mid(InLine, i, 1), "'", false) == 0 & temp == 0))
                                {
                                    bSplit = true;
                                }

                                if ((i > 0 & temp == 0 & Operators.CompareString(Strings.Mid(InLine, i, 1), ":", false) == 0) && bSplit == false)
                                {
                                    // colums in this line
                                    if (InLine.Trim().Length > i)
                                    {
                                        // Only a colon with text after it causes a split, so a
                                        // colon that ends the trimmed line, as in a label such as
                                        // 'start:', stays where it is.
                                        bWorkAround = true;
                                        // The new entry goes before the current index and the
                                        // current entry moves one place on, which is why the right
                                        // part is written at iCounter rather than iCounter - 1.
                                        a_Lines.Insert(checked(iCounter - 1), Strings.Left(InLine, checked(i - 1)));
                                        a_Lines[iCounter] = Strings.Right(InLine, checked(Strings.Len(InLine) - i));
                                        bNewLine = true;
                                        break;

                                    }
                                }

                            }

                            if (bNewLine)
                            {
                                bNewLine = false;
                                break;
                            }

                            // 'else if' written as two words, found case-insensitively, is split
                            // into an 'else' entry and an 'if' entry: for 'else if a then' at
                            // position 1 the first entry is the first five characters, 'else ',
                            // and the second is ' if a then'.
                            int iPos = Strings.InStr(Strings.LCase(InLine), "else if", Microsoft.VisualBasic.CompareMethod.Binary);

                            if (iPos > 0)
                            {
                                bWorkAround = true;
                                s = Strings.Left(InLine, checked(iPos + 4));
                                a_Lines.Insert(checked(iCounter - 1), s);
                                a_Lines[iCounter] = " " + Strings.Right(InLine, checked(Strings.Len(InLine) - iPos - 4));
                                break;
                            }

                            // Single-line If with Else: when 'if' is outside a literal, no
                            // 'orelse' follows it, an 'else' follows with no 'end if' after it,
                            // and 'then' lies before that else, the line is rebuilt as a block.
                            // 'if a then b else c' becomes the entries 'if a then', 'b', 'else',
                            // 'c' and ' End IF'.
                            iPos = Strings.InStr(Strings.LCase(InLine), "if", Microsoft.VisualBasic.CompareMethod.Binary);
                            if (iPos > 0 && IsInString(InLine, iPos) == false)
                            {
                                // A line holding 'orelse' is left alone, since the letters of that
                                // operator contain 'else' without being an Else clause.
                                int j = Strings.InStr(checked(iPos + 1), Strings.LCase(InLine), "orelse", Microsoft.VisualBasic.CompareMethod.Binary);
                                if (j == 0)
                                {
                                    iPos = Strings.InStr(checked(iPos + 1), Strings.LCase(InLine), "else", Microsoft.VisualBasic.CompareMethod.Binary);
                                    //'schau mir den Else an 
                                    if (iPos > 0 && Strings.InStr(checked(iPos + 1), Strings.LCase(InLine), "end if", Microsoft.VisualBasic.CompareMethod.Binary) == 0)
                                    {
                                        string sLine = Strings.Left(InLine, checked(iPos - 1));
                                        int ThenPos = 0;
                                        ThenPos = Strings.InStr(Strings.LCase(sLine), "then", Microsoft.VisualBasic.CompareMethod.Binary);
                                        if (ThenPos != 0)
                                        {
                                            bWorkAround = true;
                                            // Inserting at the same index each time puts the last
                                            // insert first, so the final order is the If-Then
                                            // head, the Then statement, 'else', then the Else
                                            // statement.
                                            a_Lines.Insert(checked(iCounter - 1), Strings.Right(InLine, checked(Strings.Len(InLine) - iPos - 4)));
                                            a_Lines.Insert(checked(iCounter - 1), "else");
                                            a_Lines.Insert(checked(iCounter - 1), Strings.Right(sLine, checked(sLine.Length - ThenPos - 4)).Trim());
                                            a_Lines.Insert(checked(iCounter - 1), Strings.Left(sLine, checked(ThenPos + 4)).Trim());
                                            // The entry being split has been pushed four places on
                                            // by the inserts and is overwritten with End IF to
                                            // close the new block. In 'if a then b else c',
                                            // ThenPos is 6 and the else position 13, giving 'if a
                                            // then' from the first ten characters of 'if a then b
                                            // ', 'b' from its last two, and 'c' from the last
                                            // character of the line.
                                            a_Lines[checked(iCounter + 3)] = " End IF";
                                            break;
                                        }
                                    }
                                }
                            }
                            if (bNewLine)
                            {
                                bNewLine = false;
                                break;
                            }

                        }
                    }
                }

                // Conversion loop: every entry of a_Lines produces exactly one output line (empty,
                // comment or converted), and Dim and import lines are only added in front, so
                // compiler error lines relate to entries through the single offset
                // m_iSkriptStartZeile. Entry numbers in messages count entries after the split
                // passes, so they differ from file lines wherever lines were split.
                for (int iCounter2 = 1; iCounter2 <= a_Lines.Count; iCounter2++)
                {
                    try
                    {
                        InLine = Strings.Trim(Conversions.ToString(a_Lines[checked(iCounter2 - 1)]));

                        InLine = InLine.Replace("\t", " ");

                        InLine = InLine.Trim(' ');

                        // The directive lines linenron and linenroff switch the line-number prefix
                        // on or off from this point on and are themselves emitted as empty output
                        // lines.
                        if (InLine.Length > 0 && InLine.ToLower().StartsWith("linenron"))
                        {
                            bo_dbgLineNr = true;
                            InLine = "";
                        }


                        if (InLine.Length > 0 && InLine.ToLower().StartsWith("linenroff"))
                        {
                            bo_dbgLineNr = false;
                            InLine = "";
                        }

                        // An empty entry becomes a lone apostrophe; being one character long it
                        // fails the length test further down and is written as an empty output
                        // line.
                        if (Operators.CompareString(InLine, "", false) == 0)
                        {
                            InLine = "'";
                        } // leerzeile sinnlos

                        int iVar = 0;

                        //' Korrekturen
                        //'############
                        // ><-Fehler
                        int i = Strings.InStr(1, InLine, "><", CompareMethod.Binary);
                        // Operator rewrites: the first '><' becomes '<>' when an even number of
                        // quotes precedes it, that is, outside a literal; later occurrences in the
                        // same line are not touched. 'if a >< b then' becomes 'if a <> b then',
                        // built from the first five characters, '<>', and the last seven. The two
                        // blocks below do the same for '=<' and '=>', giving '<=' and '>='.
                        if (i > 0)
                        {
                            int iQuotes = 0;
                            for (int j = 1; j <= i; j++)
                            {
                                if (Operators.CompareString(Strings.Mid(InLine, j, 1), "\"", false) == 0)
                                {
                                    iQuotes = checked(iQuotes + 1);
                                    if (iQuotes == 2)
                                    {
                                        iQuotes = 0;
                                    }
                                }

                            }

                            if (iQuotes == 0)
                                InLine = Strings.Left(InLine, checked(i - 1)) + "<>" + Strings.Right(InLine, Strings.Len(InLine) - i - 1);
                        }
                        // =< -Fehler
                        i = Strings.InStr(1, InLine, "=<", CompareMethod.Binary);
                        if (i > 0)
                        {
                            int iQuotes = 0;
                            for (int j = 1; j <= i; j++)
                            {
                                if (Operators.CompareString(Strings.Mid(InLine, j, 1), "\"", false) == 0)
                                {
                                    iQuotes = checked(iQuotes + 1);
                                    if (iQuotes == 2)
                                    {
                                        iQuotes = 0;
                                    }
                                }

                            }

                            if (iQuotes == 0)
                                InLine = Strings.Left(InLine, checked(i - 1)) + "<=" + Strings.Right(InLine, Strings.Len(InLine) - i - 1);
                        }

                        // => -Fehler
                        i = Strings.InStr(1, InLine, "=>", CompareMethod.Binary);
                        if (i > 0)

                        {
                            int iQuotes = 0;
                            for (int j = 1; j <= i; j++)
                            {
                                if (Operators.CompareString(Strings.Mid(InLine, j, 1), "\"", false) == 0)
                                {
                                    iQuotes = checked(iQuotes + 1);
                                    if (iQuotes == 2)
                                    {
                                        iQuotes = 0;
                                    }
                                }

                            }

                            if (iQuotes == 0)
                                InLine = Strings.Left(InLine, checked(i - 1)) + ">=" + Strings.Right(InLine, Strings.Len(InLine) - i - 1);
                        }

                        temp = 0;

                        temp2 = 0;
                        // A space before '(' is removed, turning 'call foo (1)' into 'call
                        // foo(1)', when the ' (' is outside a literal and not inside a
                        // ##-delimited section; only the first occurrence in the line is handled.
                        i = Strings.InStr(1, InLine, " (", CompareMethod.Binary);
                        if (i > 0 &  !IsInString(InLine,i))
                        {
                            for (int j = 1; j <= i; j++)
                            {
                                if (Operators.CompareString(Strings.Mid(InLine, i, 1), "\"", false) == 0)
                                {
                                    temp = checked(temp + 1);
                                    if (temp == 2)
                                    {
                                        temp = 0;
                                    }
                                }
                                if (j < i)
                                {
                                    // temp2 counts '##' marks starting before the space and drops
                                    // back to 0 at two; an odd count means the space lies between
                                    // two '##' marks and is kept.
                                    if (Operators.CompareString(Strings.Mid(InLine, j, 2), "##", false) == 0)
                                    {
                                        temp2 = checked(temp2 + 1);
                                        if (temp2 == 2)
                                        {
                                            temp2 = 0;
                                        }
                                    }
                                }

                            }


                            if (temp == 0 & temp2 == 0)
                            {
                                // Taking the first i - 1 characters and the last Len - i
                                // characters drops exactly the space at position i.
                                InLine = checked(Strings.Left(InLine, i - 1) + Strings.Right(InLine, Strings.Len(InLine) - i));
                            }


                        }
                        //'#### Zugriff auf globale Variablen 
                        if ((GlobalFile.Script_use_GlobalNames == GlobalFile.Script_use_GlobalNames) && InLine != null && InLine.Length > 4)
                        {
                            // Global-name handling for this line: the write pass runs first and
                            // turns one assignment to a global reference into a vdf write call,
                            // then the read pass turns every remaining reference into a vdf read
                            // call. The order matters, because once a write target has been
                            // rewritten its prefix and suffix are gone and the read pass cannot
                            // take it as a value.
                            Form db = null;

                            // GenerateGlobalNameHastable is called for each line that reaches this
                            // block, with a null Form reference, before h_GlobalNames is read
                            // below.
                            GlobalFile.GenerateGlobalNameHastable(ref db);

                            int iStartPos = 0;
                            string Scandir = ".";
                            // PreviewGNRead holds a type code taken from an attribute in the
                            // script text, -1 for none: 1 bit, 2 byte, 3 int, 4 dint, 5 real, 6
                            // string, 7 word, 8 quad, as the switches below use them. GNOffset
                            // holds a bit offset and GNCount a string length, each -1 for none;
                            // when set, each overrides the stored value of the matched entry.
                            int PreviewGNRead = -1;
                            int GNOffset = -1;
                            int GNCount = -1;
                            bool bDineError = false;
                            string sDineVariableInLine = "";

                            // The write search runs at most twice: once from the line start and,
                            // when the first hit is a comparison followed by a Then, once more
                            // from after ' then '.
                            while (true)
                            {
                                Scandir = ".";
                                PreviewGNRead = -1;
                                GNOffset = -1;
                                GNCount = -1;
                                iVar = -1;

                                //' in diesem Abschnitt wird überprüft ob in der Zeile Globale Variablen beschrieben werden.
                                i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + " =", Microsoft.VisualBasic.CompareMethod.Binary);
                                // The suffix counts as an assignment target when '=' follows it
                                // after up to seven spaces, or after one of .d .r .b .bh .bl or .0
                                // to .15 with at most one space. The patterns are tried in this
                                // fixed order and the first one found wins, so i is not
                                // necessarily the leftmost assignment in the line.
                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + "=", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + "  =", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + "   =", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + "    =", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + "     =", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + "      =", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + "       =", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + ".d =", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + ".d=", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + ".r =", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + ".r=", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + ".b =", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + ".b=", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + ".bh =", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + ".bh=", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + ".bl =", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                if (i == 0)
                                {
                                    i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + ".bl=", Microsoft.VisualBasic.CompareMethod.Binary);
                                }

                                // The bit patterns are tried from .0 to .15; '.1=' does not match
                                // '.12=', so two-digit offsets are found at their own step of the
                                // loop.
                                for (int iBit = 0; iBit <= 15; iBit++)
                                {
                                    if (i == 0)
                                    {
                                        i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + "." + iBit.ToString() + " =", Microsoft.VisualBasic.CompareMethod.Binary);
                                        if (i > 0)
                                            break;
                                    }

                                    if (i == 0)
                                    {
                                        i = Strings.InStr(checked(iStartPos + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix + "." + iBit.ToString() + "=", Microsoft.VisualBasic.CompareMethod.Binary);
                                        if (i > 0)
                                            break;
                                    }

                                }

                                // No assignment to a global reference in this line, so the write
                                // pass ends here.
                                if (i <= 0)
                                    break;

                                //' Suche nach dem Prefix rückwärts ab dem gefundenen Suffix
                                temp = Strings.InStrRev(InLine, GlobalFile.glb_Script_GlobalNamen_Prefix, checked(i - 1), Microsoft.VisualBasic.CompareMethod.Binary);

                                // temp is the last prefix before the suffix hit; the write is only
                                // considered when such a prefix exists before the suffix.
                                if (!(i > temp & temp > 0))
                                    break;

                                //' Vermeidung von Fehler in Variablen im IF oder FOR
                                temp2 = Strings.InStr(1, Strings.Left((InLine.ToLower()), checked(temp - 1)), "if ", Microsoft.VisualBasic.CompareMethod.Binary);
                                // temp2 becomes the position of 'if ', else 'loop ', else 'while
                                // ', else 'until ' in the text before the prefix, the first of
                                // these found in that order; each later search runs only while the
                                // earlier ones found nothing.
                                if (!(temp > temp2 & temp2 > 0))
                                {
                                    if (temp2 == 0)
                                    {
                                        temp2 = Strings.InStr(1, Strings.Left((InLine.ToLower()), checked(temp - 1)), "loop ", Microsoft.VisualBasic.CompareMethod.Binary);
                                    }

                                    if (!(temp > temp2 & temp2 > 0))
                                    {
                                        if (temp2 == 0)
                                        {
                                            temp2 = Strings.InStr(1, Strings.Left((InLine.ToLower()), checked(temp - 1)), "while ", Microsoft.VisualBasic.CompareMethod.Binary);
                                        }

                                        if (!(temp > temp2 & temp2 > 0))
                                        {
                                            if (temp2 == 0)
                                            {
                                                temp2 = Strings.InStr(1, Strings.Left((InLine.ToLower()), checked(temp - 1)), "until ", Microsoft.VisualBasic.CompareMethod.Binary);
                                            }
                                        }
                                    }
                                }

                                // With no such keyword before the prefix, the line is a plain
                                // assignment and is converted. With one, the '=' is taken as a
                                // comparison unless ' then ' appears before the prefix, as in 'if
                                // x = 1 then A = 5' where A is written as a global reference; then
                                // the write to A is converted.
                                iVar = Strings.InStr(1, (InLine.ToLower()), " then ", Microsoft.VisualBasic.CompareMethod.Binary);
                                bDineError = false;
                                if (!(temp > temp2 & temp2 > 0))
                                {
                                    bDineError = true;
                                    break;
                                }

                                if (iVar < temp & iVar > 1)
                                {
                                    //'THEN gefunden
                                    bDineError = true;
                                    break;
                                }

                                // 'Kein THEN vor der Variable gefunden
                                if (iVar <= 1 || iStartPos != 0)
                                    break;

                                // A keyword but no ' then ' before the prefix: if ' then ' appears
                                // later, the search is repeated once from that position, so in 'if
                                // A = 1 then B = 5' the comparison on A is passed over and the
                                // write to B is converted. Otherwise the write pass ends without
                                // any conversion, and the read pass handles the reference.
                                iStartPos = iVar;
                            }

                            if (bDineError)
                            {
                                // The global name is the lowercased text between prefix and
                                // suffix, and sHelp2 is everything after the suffix: an optional
                                // attribute, the '=' and the whole value, up to the end of the
                                // line.
                                sDineVariableInLine = Strings.Mid(InLine, checked(temp + GlobalFile.glb_Script_GlobalNamen_Prefix.Length), checked(i - temp - GlobalFile.glb_Script_GlobalNamen_Prefix.Length)).ToLower();
                                string sHelp2 = Strings.Right(InLine, checked(InLine.Length - i - GlobalFile.glb_Script_GlobalNamen_Suffix.Length + 1)).Trim();
                                PreviewGNRead = -1;
                                GNOffset = -1;

                                // Three-character attributes are tested first so that '.12' is not
                                // read as '.1': in '.12 = 1' the first three characters give bit
                                // offset 12, while '.1 = 1' fails this test, its first three
                                // characters being '.1 ' with the space, and gets offset 1 from
                                // the two-character tests below.
                                if (sHelp2.Length > 0)
                                {
                                    string SpecAttrib = Strings.Left(sHelp2, 3).ToLower();
                                    if (Operators.CompareString(SpecAttrib, ".10", false) == 0)
                                    {
                                        PreviewGNRead = 1;
                                        GNOffset = 10;
                                    }
                                    else if (Operators.CompareString(SpecAttrib, ".11", false) == 0)
                                    {
                                        PreviewGNRead = 1;
                                        GNOffset = 11;
                                    }
                                    else if (Operators.CompareString(SpecAttrib, ".12", false) == 0)
                                    {
                                        PreviewGNRead = 1;
                                        GNOffset = 12;
                                    }
                                    else if (Operators.CompareString(SpecAttrib, ".13", false) == 0)
                                    {
                                        PreviewGNRead = 1;
                                        GNOffset = 13;
                                    }
                                    else if (Operators.CompareString(SpecAttrib, ".14", false) == 0)
                                    {
                                        PreviewGNRead = 1;
                                        GNOffset = 14;
                                    }
                                    else if (Operators.CompareString(SpecAttrib, ".15", false) == 0)
                                    {
                                        PreviewGNRead = 1;
                                        GNOffset = 15;
                                    }
                                    else if (Operators.CompareString(SpecAttrib, ".bl", false) == 0)
                                    {
                                        PreviewGNRead = 2;
                                        GNOffset = 0;
                                    }
                                    else if (Operators.CompareString(SpecAttrib, ".bh", false) == 0)
                                    {
                                        // ".bh" selects the high byte, which is a byte read at bit
                                        // offset 8. ".bl" is the low byte, at offset 0, as in the
                                        // read path.
                                        PreviewGNRead = 2;
                                        GNOffset = 8;
                                    }

                                    if (PreviewGNRead != -1)
                                    {
                                        // Removing the three attribute characters leaves '= value'
                                        // or 'value' in sHelp2.
                                        sHelp2 = Strings.Right(sHelp2, checked(sHelp2.Length - 3)).Trim();
                                    }
                                }

                                if (PreviewGNRead == -1)
                                {
                                    string SpecAttrib2 = Strings.Left(sHelp2, 2).ToLower();
                                    if (Operators.CompareString(SpecAttrib2, ".b", false) == 0)
                                    {
                                        PreviewGNRead = 2; // byte
                                        GNOffset = 0;
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".i", false) == 0)
                                    {
                                        PreviewGNRead = 3; // int
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".d", false) == 0)
                                    {
                                        PreviewGNRead = 4; // dint
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".r", false) == 0)
                                    {
                                        PreviewGNRead = 5; // real
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".s", false) == 0)
                                    {
                                        PreviewGNRead = 6; // string
                                        GNCount = 0;
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".w", false) == 0)
                                    {
                                        PreviewGNRead = 7; // word
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".q", false) == 0)
                                    {
                                        PreviewGNRead = 8; // quad
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".0", false) == 0)
                                    {
                                        PreviewGNRead = 1; // Bit
                                        GNOffset = 0;
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".1", false) == 0)
                                    {
                                        PreviewGNRead = 1; // Bit
                                        GNOffset = 1;
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".2", false) == 0)
                                    {
                                        PreviewGNRead = 1; // Bit
                                        GNOffset = 2;
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".3", false) == 0)
                                    {
                                        PreviewGNRead = 1; // Bit
                                        GNOffset = 3;
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".4", false) == 0)
                                    {
                                        PreviewGNRead = 1; // Bit
                                        GNOffset = 4;
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".5", false) == 0)
                                    {
                                        PreviewGNRead = 1; // Bit
                                        GNOffset = 5;
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".6", false) == 0)
                                    {
                                        PreviewGNRead = 1; // Bit
                                        GNOffset = 6;
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".7", false) == 0)
                                    {
                                        PreviewGNRead = 1; // Bit
                                        GNOffset = 7;
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".8", false) == 0)
                                    {
                                        PreviewGNRead = 1; // Bit
                                        GNOffset = 8;
                                    }
                                    else if (Operators.CompareString(SpecAttrib2, ".9", false) == 0)
                                    {
                                        PreviewGNRead = 1; // Bit
                                        GNOffset = 9;
                                    }

                                    if (PreviewGNRead != -1)
                                    {
                                        sHelp2 = Strings.Right(sHelp2, checked(sHelp2.Length - 2)).Trim();
                                    }
                                }

                                // A leading '=' is dropped, so sHelp2 now holds the value text
                                // alone.
                                if (Operators.CompareString(Strings.Left(sHelp2, 1), "=", false) == 0)
                                {
                                    sHelp2 = Strings.Right(sHelp2, checked(sHelp2.Length - 1)).Trim();
                                }

                                // The name is cleared first because GNEntry is reused for every
                                // line; without this a name left over from an earlier line would
                                // let an unknown global be written.
                                GNEntry.Name = "";

                                // Only a name found in h_GlobalNames is written, and the stored
                                // type and offset are overridden by any attribute given in the
                                // script. For an unknown name the line stays as it is and is then
                                // met by the read pass, which reports unknown names.
                                if (GlobalFile.h_GlobalNames.ContainsKey(sDineVariableInLine))
                                {
                                    object oEntry = GlobalFile.h_GlobalNames[sDineVariableInLine];
                                    GNEntry = oEntry == null ? default(GlobalFile.h_GlobalNames_Entry) : (GlobalFile.h_GlobalNames_Entry)oEntry;
                                    if (PreviewGNRead != -1)
                                    {
                                        GNEntry.VarTyp = PreviewGNRead;
                                    }
                                    if (GNOffset != -1)
                                    {
                                        GNEntry.Offset = GNOffset;
                                    }
                                }

                                // The line is rebuilt as its text before the prefix followed by
                                // the write call, so the assignment target and everything after
                                // '=' are replaced; the whole rest of the line becomes the value
                                // argument.
                                if (GNEntry.Name != null & GNEntry.Name.Length > 0)
                                {
                                    string InLineAndSuffix = Strings.Left(InLine, checked(temp - 1));
                                    string InLineGLB = "";
                                    string s_Readproperty = "";

                                    // ' Schreibzugriff erzeugen
                                    switch (GNEntry.VarTyp)
                                    {
                                        // Types 0, 3 and 7 all use writeint; bit and byte writes
                                        // use writebitb with the entry offset and a width of 1 or
                                        // 8 bits.
                                        case 0:
                                        case 3: // int
                                        case 7: // word
                                            s_Readproperty = "vdf.writeint(" + GNEntry.GR.ToString() + "," + GNEntry.PV.ToString() + "," + sHelp2 + ")";
                                            break;
                                        case 1: // Bit
                                            s_Readproperty = "vdf.writebitb(" + GNEntry.GR.ToString() + "," + GNEntry.PV.ToString() + "," + GNEntry.Offset.ToString() + ",1," + sHelp2 + ")";
                                            break;
                                        case 2: // byte
                                            s_Readproperty = "vdf.writebitb(" + GNEntry.GR.ToString() + "," + GNEntry.PV.ToString() + "," + GNEntry.Offset.ToString() + ",8," + sHelp2 + ")";
                                            break;
                                        case 4: // dint
                                            s_Readproperty = "vdf.writedint(" + GNEntry.GR.ToString() + "," + GNEntry.PV.ToString() + "," + sHelp2 + ")";
                                            break;
                                        case 5: // real
                                            // The real value is wrapped in csng; the ReplaceToken
                                            // step further down turns that csng into
                                            // system.convert.tosingle, since it follows a space.
                                            s_Readproperty = "vdf.writereal(" + GNEntry.GR.ToString() + "," + GNEntry.PV.ToString() + ", csng(" + sHelp2 + "))";
                                            break;
                                        case 6: // string
                                            s_Readproperty = "vdf.writeascii(" + GNEntry.GR.ToString() + "," + GNEntry.PV.ToString() + "," + sHelp2 + ")";
                                            break;
                                        case 8: // quad
                                            s_Readproperty = "vdf.writequad(" + GNEntry.GR.ToString() + "," + GNEntry.PV.ToString() + "," + sHelp2 + ")";
                                            break;
                                        case 9: // double
                                            s_Readproperty = "vdf.writedouble(" + GNEntry.GR.ToString() + "," + GNEntry.PV.ToString() + "," + sHelp2 + ")";
                                            break;

                                    }

                                    // InLineGLB is still empty here, so the rebuilt line ends with
                                    // the write call.
                                    InLine = InLineAndSuffix + s_Readproperty + InLineGLB;
                                }
                            }

                            //' Nun kommt der Lese-Segment für GlobVars
                            bool bUnbekannt = false;
                            // Read pass: each round replaces the first prefix-suffix reference in
                            // the line by a read call and searches again from the line start. The
                            // loop ends when no reference is left, when one lies in a literal,
                            // when a name is unknown, or when the type has no read call.
                            while (true)
                            {
                                temp = 0;
                                temp2 = 0;
                                PreviewGNRead = -1;
                                GNOffset = -1;
                                GNCount = -1;

                                //' 1. Suche nach dem 1. Vorkommen des Prefix
                                i = Strings.InStr(1, InLine, GlobalFile.glb_Script_GlobalNamen_Prefix, Microsoft.VisualBasic.CompareMethod.Binary);
                                if (i <= 0)
                                    break;

                                // temp is the first suffix after the prefix; without one the
                                // reference is not converted.
                                temp = Strings.InStr(checked(i + 1), InLine, GlobalFile.glb_Script_GlobalNamen_Suffix, Microsoft.VisualBasic.CompareMethod.Binary);
                                bool ConvertOK = false;
                                if (temp > i)
                                {
                                    ConvertOK = true;
                                    //' 2. Das gefundene Vorkommen überprüfen, ob es kein String ist... 
                                    for (iVar = 1; iVar <= i; iVar++)
                                    {
                                        // The reference is skipped when an odd number of quotes
                                        // precedes the prefix or lies between prefix and suffix,
                                        // that is, when it sits inside a literal or spans a quote;
                                        // ConvertOK false then ends the read pass and leaves any
                                        // later references as text.
                                        if (Operators.CompareString(Strings.Mid(InLine, iVar, 1), "\"", false) == 0)
                                        {
                                            temp2 = checked(temp2 + 1);
                                        }
                                        if (temp2 == 2)
                                        {
                                            temp2 = 0;
                                        }
                                    }

                                    if (temp2 == 1)
                                    {
                                        //' es ist ein String
                                        ConvertOK = false;
                                    }

                                    temp2 = 0;
                                    for (iVar = i; iVar <= temp; iVar++)
                                    {
                                        if (Operators.CompareString(Strings.Mid(InLine, iVar, 1), "\"", false) == 0)
                                        {
                                            temp2 = checked(temp2 + 1);
                                        }
                                        if (temp2 == 2)
                                        {
                                            temp2 = 0;
                                        }
                                    }

                                    if (temp2 == 1)
                                    {
                                        //' es ist ein String
                                        ConvertOK = false;
                                    }

                                    //' 3. Überprüfung auf das zu entschlüsselnde Attribut wie Int, Word etc
                                    int dt = Strings.InStr(temp, InLine, GlobalFile.glb_Script_GlobalNamen_Prefix + Scandir, Microsoft.VisualBasic.CompareMethod.Binary);
                                    // Attributes are looked for at the first prefix followed by
                                    // '.' at or after the suffix and are read from position dt +
                                    // 3. When one matches, it is cut out together with the
                                    // character just before it, starting at 1-based position dt +
                                    // 2, so the attribute text does not stay in the line.
                                    if (dt > 0 & InLine.Length >= checked(dt + 3))
                                    {
                                        // A line too short for a substring or removal throws here;
                                        // the exception is swallowed, keeping whatever type code
                                        // was already chosen.
                                        try
                                        {
                                            //Evaluation Type with more than 2 chars
                                            if (PreviewGNRead == -1 && InLine.Length >= checked(dt + 3 + 6))
                                            {
                                                // Longer attribute words are tested first: 'integer'
                                                // (seven letters, eight characters removed),
                                                // 'string' (six, seven removed, and the length count
                                                // set to 0), then the four-letter words, each
                                                // removing five characters.
                                                string sHelp1 = Strings.Mid(InLine, checked(dt + 3), 7).ToLower();
                                                if (Operators.CompareString(sHelp1, "integer", false) == 0)
                                                {
                                                    PreviewGNRead = 3;
                                                    InLine = InLine.Remove(checked(dt + 2 - 1), 8);
                                                }
                                            }


                                            if (PreviewGNRead == -1 && InLine.Length >= checked(dt + 3 + 5))
                                            {
                                                string sHelp1 = Strings.Mid(InLine, checked(dt + 3), 6).ToLower();
                                                if (Operators.CompareString(sHelp1, "string", false) == 0)
                                                {
                                                    PreviewGNRead = 6;
                                                    GNCount = 0;
                                                    InLine = InLine.Remove(checked(dt + 2 - 1), 7);
                                                }
                                            }

                                            if (PreviewGNRead == -1 && InLine.Length >= checked(dt + 3 + 3))
                                            {
                                                string sHelp1 = Strings.Mid(InLine, checked(dt + 3), 4).ToLower();

                                                if (Operators.CompareString(sHelp1, "byte", false) == 0)
                                                {
                                                    PreviewGNRead = 2; // byte
                                                }
                                                else if (Operators.CompareString(sHelp1, "dint", false) == 0)
                                                {
                                                    PreviewGNRead = 4; // dint
                                                }
                                                else if (Operators.CompareString(sHelp1, "real", false) == 0)
                                                {
                                                    PreviewGNRead = 5; // real
                                                }
                                                else if (Operators.CompareString(sHelp1, "word", false) == 0)
                                                {
                                                    PreviewGNRead = 7; // word
                                                }
                                                else if (Operators.CompareString(sHelp1, "quad", false) == 0)
                                                {
                                                    PreviewGNRead = 8; // quad
                                                }

                                                // 'byte' sets type 2 without an offset, so the
                                                // offset stored for the entry is used.
                                                if (PreviewGNRead != -1)
                                                {
                                                    InLine = InLine.Remove(checked(dt + 2 - 1), 5);
                                                }
                                            }


                                            // Two-character attributes come next: bit offsets 10
                                            // to 15 and the bytes 'bh' at offset 8 and 'bl' at
                                            // offset 0. They are tested before single characters
                                            // so that '12' is not read as bit 1.
                                            if (PreviewGNRead == -1)
                                            {
                                                //' drei stellen falsch sonst BitXXL BitXXH für Bits
                                                string SpecAttrib = Strings.Mid(InLine, checked(dt + 3), 2).ToLower();
                                                if (Operators.CompareString(SpecAttrib, "10", false) == 0)
                                                {
                                                    PreviewGNRead = 1;
                                                    GNOffset = 10;
                                                }
                                                else if (Operators.CompareString(SpecAttrib, "11", false) == 0)
                                                {
                                                    PreviewGNRead = 1;
                                                    GNOffset = 11;
                                                }
                                                else if (Operators.CompareString(SpecAttrib, "12", false) == 0)
                                                {
                                                    PreviewGNRead = 1;
                                                    GNOffset = 12;
                                                }
                                                else if (Operators.CompareString(SpecAttrib, "13", false) == 0)
                                                {
                                                    PreviewGNRead = 1;
                                                    GNOffset = 13;
                                                }
                                                else if (Operators.CompareString(SpecAttrib, "14", false) == 0)
                                                {
                                                    PreviewGNRead = 1;
                                                    GNOffset = 14;
                                                }
                                                else if (Operators.CompareString(SpecAttrib, "15", false) == 0)
                                                {
                                                    PreviewGNRead = 1;
                                                    GNOffset = 15;
                                                }
                                                else if (Operators.CompareString(SpecAttrib, "bh", false) == 0)
                                                {
                                                    PreviewGNRead = 2;
                                                    GNOffset = 8;
                                                }
                                                else if (Operators.CompareString(SpecAttrib, "bl", false) == 0)
                                                {
                                                    PreviewGNRead = 2;
                                                    GNOffset = 0;
                                                }

                                                if (PreviewGNRead != -1)
                                                {
                                                    InLine = InLine.Remove(checked(dt + 2 - 1), 3);
                                                }


                                                // A single-character attribute: the letters b, i, d,
                                                // r, s, w and q pick a type, and a digit from 0 to 9
                                                // picks a bit at that offset, removing two
                                                // characters.
                                                if (PreviewGNRead == -1)
                                                {
                                                    //'Test auf ein alleinstehendes Attribut
                                                    string sAttribChar = Strings.Mid(InLine, checked(dt + 3), 1).ToLower();
                                                    if (Operators.CompareString(sAttribChar, "b", false) == 0)
                                                    {
                                                        PreviewGNRead = 2; // byte
                                                    }
                                                    else if (Operators.CompareString(sAttribChar, "i", false) == 0)
                                                    {
                                                        PreviewGNRead = 3; // int
                                                    }
                                                    else if (Operators.CompareString(sAttribChar, "d", false) == 0)
                                                    {
                                                        PreviewGNRead = 4; // dint
                                                    }
                                                    else if (Operators.CompareString(sAttribChar, "r", false) == 0)
                                                    {
                                                        PreviewGNRead = 5; // real
                                                    }
                                                    else if (Operators.CompareString(sAttribChar, "s", false) == 0)
                                                    {
                                                        PreviewGNRead = 6; // string
                                                        GNCount = 0;
                                                    }
                                                    else if (Operators.CompareString(sAttribChar, "w", false) == 0)
                                                    {
                                                        PreviewGNRead = 7; // word
                                                    }
                                                    else if (Operators.CompareString(sAttribChar, "q", false) == 0)
                                                    {
                                                        PreviewGNRead = 8; // quad
                                                    }
                                                    else if (Operators.CompareString(sAttribChar, "0", false) == 0 || Operators.CompareString(sAttribChar, "1", false) == 0 || Operators.CompareString(sAttribChar, "2", false) == 0 || Operators.CompareString(sAttribChar, "3", false) == 0 || Operators.CompareString(sAttribChar, "4", false) == 0 || Operators.CompareString(sAttribChar, "5", false) == 0 || Operators.CompareString(sAttribChar, "6", false) == 0 || Operators.CompareString(sAttribChar, "7", false) == 0 || Operators.CompareString(sAttribChar, "8", false) == 0 || Operators.CompareString(sAttribChar, "9", false) == 0)
                                                    {
                                                        PreviewGNRead = 1; // Bit
                                                        // Conversions.ToInteger of the digit gives its
                                                        // value, so the attribute '7' selects bit offset 7.
                                                        GNOffset = Conversions.ToInteger(sAttribChar);
                                                    }

                                                    if (PreviewGNRead != -1)
                                                    {
                                                        InLine = InLine.Remove(checked(dt + 2 - 1), 2);
                                                    }
                                                }
                                            }


                                        }
                                        catch (Exception)
                                        {
                                        }
                                    }
                                }

                                if (!ConvertOK)
                                    break;

                                // The lowercased text after the prefix is the key looked up in
                                // h_GlobalNames.
                                sDineVariableInLine = Strings.Mid(InLine, checked(i + GlobalFile.glb_Script_GlobalNamen_Prefix.Length), checked(temp - i - GlobalFile.glb_Script_GlobalNamen_Suffix.Length)).ToLower();

                                // Cleared for the same reason as GNEntry above, since this
                                // variable is reused across rounds and lines.
                                GNEntryLeer.Name = "";

                                if (GlobalFile.h_GlobalNames.ContainsKey(sDineVariableInLine))
                                {
                                    object oEntry = GlobalFile.h_GlobalNames[sDineVariableInLine];
                                    GNEntryLeer = oEntry == null ? default(GlobalFile.h_GlobalNames_Entry) : (GlobalFile.h_GlobalNames_Entry)oEntry;
                                    if (GNOffset != -1)
                                    {
                                        GNEntryLeer.Offset = GNOffset;
                                    }
                                    if (PreviewGNRead != -1)
                                    {
                                        GNEntryLeer.VarTyp = PreviewGNRead;
                                    }
                                    if (GNCount != -1)
                                    {
                                        GNEntryLeer.Anzahl = GNCount;
                                    }
                                }

                                // An unknown name stops the conversion of the whole script: the
                                // loop ends with bUnbekannt set and the method returns 0 with a
                                // message in Ergebnis.
                                if (!(GNEntryLeer.Name != null & GNEntryLeer.Name.Length > 0))
                                {
                                    //' 4. Unbekannte globale Variable, dann Rückgabe mit Hinweis
                                    bUnbekannt = true;
                                    break;
                                }

                                string sRight = "";

                                // The read calls mirror the write calls: types 0 and 3 use
                                // readint, bit and byte use readbitb with a width of 1 or 8, and
                                // string reads pass a byte count.
                                switch (GNEntryLeer.VarTyp)
                                {
                                    case 0:
                                    case 3: // int
                                        sRight = "vdf.readint(" + GNEntryLeer.GR.ToString() + "," + GNEntryLeer.PV.ToString() + ")";
                                        break;
                                    case 1: // Bit
                                        sRight = "vdf.readbitb(" + GNEntryLeer.GR.ToString() + "," + GNEntryLeer.PV.ToString() + "," + GNEntryLeer.Offset.ToString() + ",1)";
                                        break;
                                    case 2: // byte
                                        sRight = "vdf.readbitb(" + GNEntryLeer.GR.ToString() + "," + GNEntryLeer.PV.ToString() + "," + GNEntryLeer.Offset.ToString() + ",8)";
                                        break;
                                    case 4: // dint
                                        sRight = "vdf.readdint(" + GNEntryLeer.GR.ToString() + "," + GNEntryLeer.PV.ToString() + ")";
                                        break;
                                    case 5: // real
                                        sRight = "vdf.readreal(" + GNEntryLeer.GR.ToString() + "," + GNEntryLeer.PV.ToString() + ")";
                                        break;
                                    case 6: // string
                                        // The string byte count is (Anzahl + 1) * 2: Anzahl 9
                                        // gives 20, and the 's' or 'string' attribute, which sets
                                        // Anzahl to 0, gives 2.
                                        sRight = "vdf.readascii(" + GNEntryLeer.GR.ToString() + "," + GNEntryLeer.PV.ToString() + "," + checked((GNEntryLeer.Anzahl + 1) * 2).ToString() + ")";
                                        break;
                                    case 7: // word
                                        sRight = "vdf.readword(" + GNEntryLeer.GR.ToString() + "," + GNEntryLeer.PV.ToString() + ")";
                                        break;
                                    case 8: // quad
                                        sRight = "vdf.readquad(" + GNEntryLeer.GR.ToString() + "," + GNEntryLeer.PV.ToString() + ")";
                                        break;
                                    case 9: // double
                                        sRight = "vdf.readdouble(" + GNEntryLeer.GR.ToString() + "," + GNEntryLeer.PV.ToString() + ")";
                                        break;
                                }

                                // A type code with no read call leaves sRight empty and ends the
                                // pass, leaving the reference as text.
                                if (sRight.Length <= 0)
                                    break;

                                // Every occurrence of the same reference text in the line is
                                // replaced at once, not only the one found.
                                InLine = InLine.Replace(Strings.Mid(InLine, i, checked(temp - i + Strings.Len(GlobalFile.glb_Script_GlobalNamen_Suffix))), sRight);
                            }

                            if (bUnbekannt)
                            {
                                if (sDineVariableInLine.Length > 0)
                                {
                                    // The message gives the entry number counted after the split
                                    // passes and the reference rebuilt from prefix, name and
                                    // suffix; the second form, used when no name was taken, shows
                                    // the line itself.
                                    Ergebnis = "Line " + iCounter2.ToString() + ": " + GlobalFile.glb_Script_GlobalNamen_Prefix + sDineVariableInLine + GlobalFile.glb_Script_GlobalNamen_Suffix + " unknown Global Variable";
                                }
                                else
                                {
                                    Ergebnis = "Line " + iCounter2.ToString() + ":" + InLine + " unknown Global Variable";
                                }

                                return 0;
                            }
                        }

                        //' ###################################################

                        rk = checked(rk + 1);
                        // rk has just been raised for this entry. Entries of one character or
                        // less, including the apostrophe used for empty entries, skip conversion
                        // and become empty output lines.
                        if ((InLine != null && InLine.Length > 1))
                        {
                            string InLineLow = InLine.ToLower();
                            bool RemeLine = false;

                            // Comment lines, starting with an apostrophe or with rem, are copied
                            // unchanged with a trailing space, and the debug markers are read from
                            // them again, including 'linenr=off.
                            if ((Operators.CompareString(Strings.Left(InLineLow, 1), "'", false) == 0 | Operators.CompareString(Strings.Left(InLineLow, 4), "rem ", false) == 0 | Operators.CompareString(InLineLow, "rem", false) == 0))
                            {
                                Skript = Skript + InLine + " \r\n";

                                if (Strings.InStr(1, InLineLow, "'debugmode=on", CompareMethod.Binary) != 0)
                                    debugMode = true;

                                if (Strings.InStr(1, InLineLow, "'linenr=on", CompareMethod.Binary) != 0)
                                    bo_dbgLineNr = true;

                                if (Strings.InStr(1, InLineLow, "'linenr=off", CompareMethod.Binary) != 0)
                                    bo_dbgLineNr = false;
                            }
                            else
                            {
                                // A leading '!' is removed and RemeLine set, so the line skips
                                // variable inference and the function-name swaps further down,
                                // though the call conversion of listed names still applies to it.
                                if (Operators.CompareString(Strings.Left(InLineLow, 1), "!", false) == 0)
                                {
                                    InLine = Strings.Right(InLine, checked(Strings.Len(InLine) - 1));
                                    RemeLine = true;

                                }
                                //' Wenn Zeile mit Dim beginnt dann hier Gesammelt für die endgültige variabeln definition
                                if (Operators.CompareString(Strings.Left(InLineLow, 4), "dim ", false) == 0)
                                {
                                    // Dim lines: the declared name goes into a_Variables so that
                                    // inference does not declare it again. 'dim a as string' gives
                                    // 'a'; 'dim a, b as integer' gives the single entry 'a, b'.
                                    if (Strings.InStr(InLineLow, " as ", Microsoft.VisualBasic.CompareMethod.Binary) != 0)
                                    {
                                        string sVarName = Strings.Trim(Strings.Right(InLineLow, checked(Strings.Len(InLineLow) - 4)));
                                        int iPos = Strings.InStr(sVarName, " as ", CompareMethod.Binary);
                                        sVarName = Strings.Trim(Strings.Left(sVarName, checked(iPos - 1)));
                                        a_Variables.Add(sVarName);
                                    }
                                    else
                                    {
                                        // A Dim without As gets ' As Integer' appended, and the
                                        // whole line is lowercased in the process: 'Dim Count'
                                        // becomes 'dim count As Integer' and 'count' is recorded.
                                        InLine = InLineLow + " As Integer";
                                        string sVarName = Strings.Trim(Strings.Right(InLineLow, checked(Strings.Len(InLineLow) - 4)));
                                        a_Variables.Add(sVarName);
                                    }
                                    // Dim lines also skip inference and the swaps, so function
                                    // names inside an initialiser stay as written.
                                    RemeLine = true;
                                }

                                if (RemeLine == false)
                                {
                                    // Inference scan: each '=', '<' or '>' outside a literal is
                                    // taken as a possible assignment, and the text before it as a
                                    // possible variable name. The scan does not stop at the first
                                    // one, so one line can add several names.
                                    for (int ic2 = 1; ic2 <= InLineLow.Length; ic2++)
                                    {
                                        string sChar = Strings.Mid(InLineLow, ic2, 1);

                                        if (Operators.CompareString(sChar, "\"", false) == 0)
                                        {
                                            iAnfuehrung = checked(iAnfuehrung + 1);
                                            if (iAnfuehrung == 2)
                                            {
                                                iAnfuehrung = 0;
                                            }


                                            continue;
                                        }

                                        if ((Operators.CompareString(sChar, " ", false) == 0))
                                            continue;

                                        if ((Operators.CompareString(sChar, ":", false) == 0))
                                            continue;

                                        if ((Operators.CompareString(sChar, "=", false) == 0))
                                        {
                                            // Weiter
                                        }
                                        else if ((Operators.CompareString(sChar, "<", false) == 0) | (Operators.CompareString(sChar, ">", false) == 0) | (Operators.CompareString(sChar, ">=", false) == 0) | (Operators.CompareString(sChar, "<=", false) == 0) | (Operators.CompareString(sChar, "<>", false) == 0))
                                        {
                                            //Andersrum Prüfen
                                        }
                                        else
                                        {
                                            continue;
                                        }

                                        if ((iAnfuehrung == 0))
                                        {
                                            // sParameter is the text before the operator and sWert
                                            // the text after it; both come from the lowercased
                                            // line, so inferred names are lowercase.
                                            string sParameter = Strings.Trim(Strings.Left(InLineLow, checked(ic2 - 1)));
                                            string sWert = Strings.Trim(Strings.Right(InLineLow, checked(Strings.Len(InLineLow) - ic2)));

                                            int LenLine = Strings.Len(sParameter);

                                            // Any '(' in the candidate points to an array element,
                                            // call or expression, and the candidate is dropped.
                                            for (int iLoop = LenLine; iLoop >= 1; iLoop = checked(iLoop + -1))
                                            {
                                                if ((Operators.CompareString(Strings.Mid(sParameter, iLoop, 1), "(", false) == 0))
                                                {
                                                    sParameter = "";
                                                    break;
                                                }
                                            }

                                            // 'for i = 1 to 10' yields 'i': the '=' gives the
                                            // candidate 'for i', and the 'for ' prefix is cut off.
                                            if ((Operators.CompareString(Strings.LCase(Strings.Left(sParameter, 4)), "for ", false) == 0))
                                            {
                                                sParameter = Strings.LTrim(Strings.Right(sParameter, checked((Strings.Len(sParameter) - 3))));
                                            }

                                            // A candidate holding 'if ' is part of a condition and
                                            // is dropped.
                                            if (Strings.InStr(1, sParameter, "if ", CompareMethod.Binary) > 0)
                                            {
                                                sParameter = "";
                                            }

                                            if ((Operators.CompareString(Strings.Left(sParameter, 5), "while", false) == 0))
                                            {
                                                sParameter = Strings.Trim(Strings.Right(sParameter, checked(sParameter.Length - Strings.Len("while"))));

                                            }

                                            // 'do while x < 5' yields 'x': the candidate 'do while
                                            // x' loses its keyword, and only the first word of the
                                            // rest is kept.
                                            if ((Operators.CompareString(Strings.Left(sParameter, 8), "do while", false) == 0))
                                            {
                                                sParameter = Strings.Trim(Strings.Right(sParameter, checked(sParameter.Length - Strings.Len("do while"))));

                                                iVar = Strings.InStr(2, sParameter, " ", Microsoft.VisualBasic.CompareMethod.Binary);
                                                if ((iVar != 0))
                                                {
                                                    sParameter = Strings.Trim(Strings.Left(sParameter, checked(iVar - 1)));
                                                }

                                            }

                                            // 'loop ' and 'do ' prefixes are cut at the first
                                            // space; 'until ' and 'while ' by dropping their first
                                            // six characters.
                                            if ((Operators.CompareString(Strings.Left(sParameter, 5), "loop ", false) == 0) | (Operators.CompareString(Strings.Left(sParameter, 3), "do ", false) == 0))
                                            {
                                                sParameter = Strings.Trim(Strings.Mid(sParameter, Strings.InStr(sParameter, " ", CompareMethod.Binary) + 1));
                                            }

                                            if ((Operators.CompareString(Strings.Left(sParameter, 6), "until ", false) == 0) | (Operators.CompareString(Strings.Left(sParameter, 6), "while ", false) == 0))
                                            {
                                                sParameter = Strings.Trim(Strings.Mid(sParameter, 7));
                                            }

                                            // A dot marks a member or qualified name, which is not
                                            // declared.
                                            if (Strings.InStr(1, sParameter, ".", CompareMethod.Binary) > 0)
                                            {
                                                sParameter = "";
                                            }

                                            if ((Operators.CompareString(sParameter, "", false) != 0))
                                            {

                                                // For '<=' and '<>' the second character is examined
                                                // too, with '<' at the end of the candidate; it is
                                                // removed so that 'a <> b' gives 'a' both times and
                                                // the name is added once.
                                                if ((Operators.CompareString(Strings.Right(sParameter, 1), "<", false) == 0))
                                                {
                                                    sParameter = Strings.Trim(Strings.Left(sParameter, checked(Strings.Len(sParameter) - 1)));
                                                }

                                                if ((Operators.CompareString(Strings.Left(sParameter, 4), "for ", false) == 0))
                                                {
                                                    sParameter = Strings.Trim(Strings.Right(sParameter, checked(Strings.Len(sParameter) - 4)));

                                                }


                                                // Arithmetic signs are removed, so compound
                                                // assignments such as 'x += 1' reduce to 'x'.
                                                sParameter = Strings.Replace(sParameter, "+", "", 1, -1, CompareMethod.Binary);
                                                sParameter = Strings.Replace(sParameter, "-", "", 1, -1, CompareMethod.Binary);
                                                sParameter = Strings.Replace(sParameter, "*", "", 1, -1, CompareMethod.Binary);
                                                sParameter = Strings.Replace(sParameter, "/", "", 1, -1, CompareMethod.Binary);
                                                sParameter = Strings.Trim(sParameter);

                                                // The existing-name check ignores case and runs over
                                                // the whole list; a name is added to a_Variables and
                                                // a_VariablenMitTypen only when it is new.
                                                int LenvarColl = a_Variables.Count;

                                                bool IstschonVorhanden = true;

                                                if (LenvarColl > 0)
                                                {
                                                    IstschonVorhanden = false;
                                                    for (int iLoop = 1; iLoop <= a_Variables.Count; iLoop++)
                                                    {
                                                        string sKollWert = Conversions.ToString(a_Variables[checked(iLoop - 1)]);

                                                        if (Operators.CompareString(Strings.LCase(sParameter), Strings.LCase(sKollWert), false) == 0)
                                                        {
                                                            IstschonVorhanden = true;
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    IstschonVorhanden = false;
                                                }
                                                //Wenn nicht Vorhanden dann Hinzufügen
                                                if (IstschonVorhanden == false)
                                                {


                                                    a_Variables.Add(sParameter);

                                                    PV_Variable.name = sParameter;
                                                    // The default type is Integer. A value that starts
                                                    // with a quote or a known string-returning function
                                                    // makes it String. Other known calrozo/vdf return types
                                                    // are listed below.
                                                    PV_Variable.Typ = "Integer";

                                                    // The type tests compare the start of the lowercased
                                                    // value, so any value beginning with one of these
                                                    // texts counts, and 'lefty + 1' is typed String as
                                                    // well. The first test that matches decides the
                                                    // type.
                                                    if ((Operators.CompareString(Strings.Left(sWert, 1), "\"", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, 4), "left", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, 5), "right", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, 3), "mid", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, 5), "space", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, 6), "string", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, 5), "lcase", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, 5), "ucase", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, 3), "hex", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, 3), "val", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, 3), "oct", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, 4), "trim", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, 5), "ltrim", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, 5), "rtrim", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, 9), "strrevers", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, 11), "weekdayname", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.sclipbgettext").Length), "calrozo.sclipbgettext", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.readusername").Length), "calrozo.readusername", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.readmsg").Length), "calrozo.readmsg", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.readftext").Length), "calrozo.readftext", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("CALROZO.TabReadCel").Length), "calrozo.tabreadcel", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("CALROZO.readglobalname").Length), "calrozo.readglobalname", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.loadtextfile").Length), "calrozo.loadtextfile", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.loadtextfile").Length), "calrozo.loadtextfile", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }

                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.readglobbuffer").Length), "calrozo.readglobbuffer", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.setlocaltime").Length), "calrozo.setlocaltime", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.setfolder").Length), "calrozo.setfolder", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.getfolder").Length), "calrozo.getfolder", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.readfattr").Length), "calrozo.readfattr", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.getmousepos").Length), "calrozo.getmousepos", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.saveuserlogin").Length), "calrozo.saveuserlogin", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.getuserri").Length), "calrozo.getuserri", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.lw_readytoprint").Length), "calrozo.lw_readytoprint", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Boolean";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.getdateformat").Length), "calrozo.getdateformat", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.gettimeformat").Length), "calrozo.gettimeformat", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.playsound").Length), "calrozo.playsound", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_load").Length), "calrozo.db_load", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_next").Length), "calrozo.db_next", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_previous").Length), "calrozo.db_previous", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_first").Length), "calrozo.db_first", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_last").Length), "calrozo.db_last", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_new").Length), "calrozo.db_new", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_delete").Length), "calrozo.db_delete", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_save").Length), "calrozo.db_save", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_discard").Length), "calrozo.db_discard", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_setvalue").Length), "calrozo.db_setvalue", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_getvalue").Length), "calrozo.db_getvalue", false) == 0))
                                                    {
                                                        // A db_getvalue result is declared Object, and the
                                                        // tests below use 'String()' and 'String(,)' for
                                                        // one- and two-dimensional string arrays.
                                                        PV_Variable.Typ = "Object";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_getrecordcount").Length), "calrozo.db_getrecordcount", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_getfieldcount").Length), "calrozo.db_getfieldcount", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }

                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_getcurrentrecordindex").Length), "calrozo.db_getrecordcount", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }

                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_getfieldnames").Length), "calrozo.db_getfieldnames", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String()";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_cleartable").Length), "calrozo.db_cleartable", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_showtable").Length), "calrozo.db_showtable", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_execute").Length), "calrozo.db_execute", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_setselectstring").Length), "calrozo.db_setselectedstring", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_settable").Length), "calrozo.db_settable", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_isactive").Length), "calrozo.db_isactive", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_setstatus").Length), "calrozo.db_setstatus", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_getstatus").Length), "calrozo.db_getstatus", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.getldapusers").Length), "calrozo.getldapusers", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String()";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.verifyldapuser").Length), "calrozo.verifyldapuser", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Boolean";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.getldapgroups").Length), "calrozo.getldapgroups", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String()";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.getldapfullusername").Length), "calrozo.getldapfullusername", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.read_csv").Length), "calrozo.read_csv", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String(,)";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.read_xlsx").Length), "calrozo.read_xlsx", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String(,)";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.tabexport_stringarray").Length), "calrozo.tabexport_stringarray", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String(,)";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.db_export_stringarray").Length), "calrozo.db_export_stringarray", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String(,)";
                                                    }

                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.readascii").Length), "vdf.readascii", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }

                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.readascii").Length), "vdf.readascii", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.readreal").Length), "vdf.readreal", false) == 0))
                                                    {
                                                        // Real reads give Single, quad reads Int64 and
                                                        // swap16 Int16, matching the value widths those
                                                        // calls return in the generated code.
                                                        PV_Variable.Typ = "Single";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.readsit").Length), "vdf.readsit", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Single";
                                                    }

                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.readintb").Length), "vdf.readintb", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer()";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.readdouble").Length), "vdf.readdouble", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Double";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.readword").Length), "vdf.readword", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.readquad").Length), "vdf.readquad", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Int64";
                                                    }

                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.swap16").Length), "vdf.swap16", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Int16";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.swap32").Length), "vdf.swap32", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.readarrayitem").Length), "vdf.readarrayitem", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }

                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.averagearray").Length), "vdf.averagearray", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.readarray").Length), "vdf.readarray", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer()";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.array_load").Length), "vdf.array_load", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.array_save").Length), "vdf.array_save", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }

                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.array_Length").Length), "vdf.array_Length", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.msgcount").Length), "calrozo.msgcount", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.msgfetch").Length), "calrozo.msgfetch", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "String";
                                                    }

                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("calrozo.getfieldnrbyfieldname").Length), "calrozo.getfieldnrbyfieldname", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.getreallow").Length), "vdf.getreallow", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.getrealhigh").Length), "vdf.getrealhigh", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.int2real").Length), "vdf.int2real", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "single";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.getdintlow").Length), "vdf.getdintlow", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.getdinthigh").Length), "vdf.getdinthigh", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Operators.CompareString(Strings.Left(sWert, ("vdf.int2dint").Length), "vdf.int2dint", false) == 0))
                                                    {
                                                        PV_Variable.Typ = "Integer";
                                                    }
                                                    else if ((Strings.InStr(1, sWert, "calrozo.", CompareMethod.Binary) > 0 | Strings.InStr(1, sWert, "vdf.", CompareMethod.Binary) > 0 | Strings.InStr(1, sWert, "debug.", CompareMethod.Binary) > 0))
                                                    {
                                                    }
                                                    else
                                                    {
                                                        // Reached only when the value names no vdf, calrozo
                                                        // or debug call: a numeric literal with a fractional
                                                        // part makes the variable Single, anything else
                                                        // keeps Integer, and a failed parse is ignored.
                                                        try
                                                        {
                                                            if ((Information.IsNumeric(sWert) == true))
                                                            {
                                                                if ((Strings.InStr(sWert, ".", CompareMethod.Binary) != 0))
                                                                {
                                                                    // The dot is replaced by a comma before
                                                                    // Convert.ToSingle, which parses with the current
                                                                    // culture; under a comma-decimal culture '2.5' gives
                                                                    // 2.5, whose whole-number part differs from it, so
                                                                    // the type is Single, while '3' stays Integer.
                                                                    StringType.MidStmtStr(ref sWert, Strings.InStr(sWert, ".", CompareMethod.Binary),
                                                                               1, ",");
                                                                }

                                                                Single singleZahl = Convert.ToSingle(sWert);
                                                                if (Conversion.Fix(singleZahl) != singleZahl)
                                                                {
                                                                    PV_Variable.Typ = "Single";
                                                                }
                                                            }
                                                        }
                                                        catch (FormatException)
                                                        {
                                                        }
                                                        catch (Exception)
                                                        {
                                                        }
                                                    }

                                                    // The Vartyp is stored with the name and type found;
                                                    // it later becomes a Dim line and is also used to
                                                    // recognise typed variables passed to write calls.
                                                    a_VariablenMitTypen.Add(PV_Variable);
                                                }
                                            }
                                        }
                                    }
                                }
                            }

                            //' Hier folgt die Konvertierung
                            if (InLine.Length > 1)
                            {
                                // sLCaseInLine is a lowercase twin of InLine used for searching;
                                // each edit to InLine below is mirrored in it, so positions found
                                // in one stay valid in the other.
                                string sLCaseInLine = InLine.ToLower();

                                for (int functionTmpLen = 0; functionTmpLen <= checked(SkriptFunctions.Length - 1); functionTmpLen++)
                                {
                                    if (Operators.CompareString(SkriptFunctions[functionTmpLen], null, false) != 0)
                                    {
                                        //Wenn Funktion dann hole sie mal
                                        string sSkriptFunction = Strings.Trim(SkriptFunctions[functionTmpLen].ToLower());

                                        if ((Operators.CompareString(sSkriptFunction, "", false) != 0))
                                        {
                                            // A name is only converted when a space follows it; a
                                            // call already written with parentheses has no space
                                            // after its name and is left alone.
                                            iVar = Strings.InStr(sLCaseInLine, sSkriptFunction + " ", CompareMethod.Binary);

                                            if ((iVar > 0))
                                            {
                                                //' Wenn ja dann fand sich Funktion im Text, jetzt folgt die Konvertierung
                                                string s_DataType = "";
                                                // s_DataType names the conversion wrapped around one
                                                // argument, bo_UsingString marks string writes,
                                                // iKommaNr says after which comma that argument
                                                // starts, and rc is the type an inferred variable
                                                // must have to be passed unwrapped.
                                                bool bo_UsingString = false;
                                                int iKommaNr = 0;
                                                string rc = "";

                                                // Only the write calls listed here get an argument
                                                // wrapped; every other listed name only gets its
                                                // parentheses.
                                                switch (sSkriptFunction)
                                                {
                                                    case "vdf.writeint":
                                                    case "vdf.writedint":
                                                    case "vdf.writeword":
                                                        // For writeint, writedint and writeword the value
                                                        // after the second comma is wrapped in
                                                        // System.convert.toInt32.
                                                        s_DataType = "System.convert.toInt32";
                                                        iKommaNr = 2;
                                                        rc = "Integer";
                                                        break;
                                                    case "vdf.writebitb":
                                                        // writebitb takes its value after the fourth comma,
                                                        // following its position and width arguments.
                                                        s_DataType = "System.convert.toInt32";
                                                        iKommaNr = 4;
                                                        rc = "Integer";
                                                        break;
                                                    case "vdf.writestatnr":
                                                    case "vdf.writedatber":
                                                    case "vdf.writewOoffs":
                                                    case "vdf.writewoanz":
                                                    case "vdf.writemodus":
                                                    case "vdf.writeinterv":
                                                        s_DataType = "System.convert.toInt32";
                                                        iKommaNr = 2;
                                                        rc = "Integer";
                                                        break;
                                                    case "vdf.writereal":
                                                    case "vdf.writesit":
                                                        s_DataType = "System.convert.toSingle";
                                                        iKommaNr = 2;
                                                        rc = "Single";
                                                        break;
                                                    case "vdf.writequad":
                                                        s_DataType = "System.convert.toInt64";
                                                        iKommaNr = 2;
                                                        rc = "Int64";
                                                        break;
                                                    case "vdf.writeascii":
                                                    case "vdf.writeglobname":
                                                    case "vdf.writebin":
                                                        // String writes use string mode instead of a
                                                        // conversion, which appends '.tostring' to the
                                                        // wrapped value.
                                                        bo_UsingString = true;
                                                        iKommaNr = 2;
                                                        rc = "String";
                                                        break;
                                                    case "vdf.writearrayitem":
                                                    case "vdf.writearrayitemdint":
                                                    case "vdf.writearrayitemreal":
                                                        // These set only iKommaNr and rc; with no conversion
                                                        // and no string mode they take the plain ')' branch
                                                        // below.
                                                        iKommaNr = 4;
                                                        rc = "Integer";
                                                        break;
                                                }

                                                if ((s_DataType.Length > 0 | bo_UsingString))
                                                {
                                                    // With a double quote anywhere in the line, string
                                                    // mode is turned off, so a string write with a
                                                    // literal argument only gets its closing
                                                    // parenthesis; numeric writes keep their wrapping.
                                                    if (Strings.InStr(sLCaseInLine, "\"", CompareMethod.Binary) > 0)
                                                    {
                                                        bo_UsingString = false;
                                                    }
                                                }

                                                int iFuncPos = Strings.InStr(sLCaseInLine, sSkriptFunction + " ", Microsoft.VisualBasic.CompareMethod.Binary);
                                                if ((iFuncPos > 0))
                                                {
                                                    // The character right after the name, the space
                                                    // found above, is overwritten with '(' in both
                                                    // strings.
                                                    StringType.MidStmtStr(ref InLine, checked(iFuncPos + Strings.Len(sSkriptFunction)), 1, "(");
                                                    StringType.MidStmtStr(ref sLCaseInLine, checked(iFuncPos + Strings.Len(sSkriptFunction)), 1, "(");
                                                }


                                                if ((s_DataType.Length > 0 | bo_UsingString))
                                                {
                                                    if ((iFuncPos == 0))
                                                    {
                                                        iFuncPos = 1;
                                                    }

                                                    // Counts commas after the name up to the
                                                    // iKommaNr-th; commas inside nested calls or
                                                    // literals are counted too. s3 becomes that comma's
                                                    // position, or stays 0 when there are fewer commas.
                                                    int s1 = iFuncPos;
                                                    int iKommas = 0;
                                                    int s3 = 0;
                                                    while ((s1 != 0))
                                                    {
                                                        s1 = Strings.InStr(checked(s1 + 1), InLine, ",", CompareMethod.Binary);
                                                        if ((s1 > 0))
                                                        {
                                                            //COUNT ALL , till...
                                                            iKommas = checked(iKommas + 1);
                                                            if ((iKommas == iKommaNr))
                                                            {
                                                                s3 = s1;
                                                                s1 = 0;
                                                            }
                                                        }
                                                    }

                                                    if ((s3 > 0))
                                                    {
                                                        string sLeft = "";
                                                        string sRight = "";
                                                        // sLeft starts as all text after that comma; the
                                                        // scan below cuts it at the first comma outside
                                                        // parentheses and moves that comma and the rest into
                                                        // sRight.
                                                        sLeft = Strings.Right(InLine, checked(InLine.Length - s3));

                                                        int functionTempLen = Strings.Len(sLeft);
                                                        if ((functionTempLen > 1))
                                                        {
                                                            temp2 = 0;
                                                            int functionTemp = 0;

                                                            for (int functionTemp2 = 1; functionTemp2 <= functionTempLen; functionTemp2++)
                                                            {
                                                                string sSkriptFunctionTmpLine = Strings.Mid(sLeft, functionTemp2, 1);

                                                                if ((Operators.CompareString(sSkriptFunctionTmpLine, "(", false) == 0))
                                                                {
                                                                    functionTemp = checked(functionTemp + 1);
                                                                }
                                                                else if ((Operators.CompareString(sSkriptFunctionTmpLine, ")", false) == 0))
                                                                {
                                                                    functionTemp = checked(functionTemp - 1);
                                                                }
                                                                else if ((Operators.CompareString(sSkriptFunctionTmpLine, ",", false) == 0 & functionTemp == 0))
                                                                {
                                                                    temp2 = functionTemp2;
                                                                    break;
                                                                }


                                                            }

                                                            if ((temp2 > 0))
                                                            {
                                                                // Taking Len - temp2 + 1 characters keeps the comma
                                                                // itself at the start of sRight.
                                                                sRight = Strings.Right(sLeft, checked(sLeft.Length - temp2 + 1));
                                                                sLeft = Strings.Left(sLeft, checked(temp2 - 1));

                                                            }
                                                        }

                                                        // GlobalNameToken marks an argument that is passed
                                                        // unwrapped: a quoted literal in string mode, or an
                                                        // inferred variable whose lowercased name and type
                                                        // match, String in string mode and rc otherwise.
                                                        bool GlobalNameToken = false;

                                                        if (bo_UsingString)
                                                        {
                                                            if ((Operators.CompareString(Strings.Left(sLeft, 1), "\"", false) == 0) & (Operators.CompareString(Strings.Right(sLeft, 1), "\"", false) == 0))
                                                            {
                                                                GlobalNameToken = true;
                                                            }

                                                            if (a_VariablenMitTypen.Count > 0 & !(GlobalNameToken))
                                                            {
                                                                PV_Suche.name = sLeft.ToLower();
                                                                PV_Suche.Typ = "String";
                                                                if (a_VariablenMitTypen.Contains(PV_Suche))
                                                                {
                                                                    GlobalNameToken = true;
                                                                }
                                                            }
                                                        }
                                                        else if (a_VariablenMitTypen.Count > 0)
                                                        {
                                                            PV_Suche.name = sLeft.ToLower();
                                                            PV_Suche.Typ = rc;
                                                            if (a_VariablenMitTypen.Contains(PV_Suche))
                                                            {
                                                                GlobalNameToken = true;
                                                            }
                                                        }

                                                        // Arguments made only of digits, signs and dots are
                                                        // never wrapped either.
                                                        if (!(IsNum(Strings.Trim(sLeft))) & !(GlobalNameToken))
                                                        {
                                                            // The line is rebuilt from the text up to the comma,
                                                            // the conversion name, '(' and the argument; the
                                                            // tail cut off after the argument comes back as
                                                            // sRight below.
                                                            InLine = Strings.Left(InLine, s3) + s_DataType + "(" + sLeft;
                                                            sLCaseInLine = Strings.Left(sLCaseInLine, s3) + s_DataType + "(" + Strings.Right(sLCaseInLine, checked(sLCaseInLine.Length - s3));

                                                            if (bo_UsingString)
                                                            {
                                                                // In string mode s_DataType is empty, so the
                                                                // argument becomes '(arg).tostring'.
                                                                InLine = Strings.RTrim(InLine) + ").tostring";
                                                                sLCaseInLine = Strings.RTrim(sLCaseInLine) + ").tostring";
                                                            }
                                                            else
                                                            {
                                                                InLine = Strings.RTrim(InLine) + ")";
                                                                sLCaseInLine = Strings.RTrim(sLCaseInLine) + ")";
                                                            }
                                                        }
                                                        else
                                                        {
                                                            // An argument that needs no wrapping is put back as
                                                            // it was.
                                                            InLine = Strings.Left(InLine, s3) + sLeft;
                                                            sLCaseInLine = Strings.Left(sLCaseInLine, s3) + sLeft;
                                                        }
                                                        // The tail and the call's own ')' are appended last.
                                                        // 'vdf.writeint 1,2,x+1' thus becomes
                                                        // 'vdf.writeint(1,2,System.convert.toInt32(x+1))'.
                                                        InLine = InLine + sRight;
                                                        InLine = InLine + ")";

                                                        sLCaseInLine = sLCaseInLine + sRight;
                                                        sLCaseInLine = sLCaseInLine + ")";

                                                    }
                                                }
                                                else
                                                {
                                                    // Calls without argument wrapping only get ')' at
                                                    // the end of the line, so 'calrozo.ScrUpdate 1'
                                                    // becomes 'calrozo.ScrUpdate(1)'.
                                                    InLine = Strings.RTrim(InLine) + ")";
                                                    sLCaseInLine = Strings.RTrim(sLCaseInLine) + ")";
                                                }
                                            }
                                        }
                                    }
                                }

                                // The swaps below are skipped for '!' and Dim lines.
                                if (RemeLine == false)
                                {
                                    // ReplaceToken swaps whole words outside literals; timer
                                    // becomes the seconds since midnight as a Single.
                                    InLine = ReplaceToken(InLine, "timer", "CSng(DateTime.Now.TimeOfDay.TotalSeconds)");
                                    // weekday( with a quoted argument is rebuilt from the text
                                    // before it, the Weekday call, the quoted text, ',
                                    // FirstDayOfWeek.Sunday' and the rest after the closing quote:
                                    // 'd = weekday("x")' becomes 'd =
                                    // Microsoft.VisualBasic.Weekday("x", FirstDayOfWeek.Sunday)'.
                                    iVar = Strings.InStr(1, InLine.ToLower(), "weekday(", CompareMethod.Binary);


                                    if ((iVar > 0))
                                    {
                                        int iQuote1 = Strings.InStr(checked(iVar + 1), InLine, "\"", CompareMethod.Binary);
                                        if ((iQuote1 > 0))
                                        {
                                            //'finding 2nd "
                                            int iQuote2 = Strings.InStr(checked(iQuote1 + 1), InLine, "\"", CompareMethod.Binary);
                                            if ((iQuote2 > 0))
                                            {
                                                string sLeft = Strings.Mid(InLine, iQuote1, checked(iQuote2 - iQuote1 + 1));
                                                string sRight = Strings.Left(InLine, checked(iVar - 1));
                                                string sMid = Strings.Right(InLine, checked(InLine.Length - iQuote2));
                                                InLine = sRight + "Microsoft.VisualBasic.Weekday(" + sLeft + ", FirstDayOfWeek.Sunday" + sMid;
                                            }
                                        }
                                        else
                                        {
                                            // Without a quote only the exact texts weekday(now)
                                            // and weekday(date), in any case, are replaced.
                                            InLine = MyReplace(InLine, "weekday(now)",
                                                       "Microsoft.VisualBasic.Weekday(System.DateTime.Now, FirstDayOfWeek.Sunday)");
                                            sLCaseInLine = Strings.LCase(sLCaseInLine);
                                            InLine = MyReplace(InLine, "weekday(date)",
                                                       "Microsoft.VisualBasic.Weekday(System.DateTime.Now, FirstDayOfWeek.Sunday)");
                                            sLCaseInLine = Strings.LCase(sLCaseInLine);
                                        }
                                    }


                                    // The word date becomes today's short date string.
                                    InLine = ReplaceToken(InLine, "date", "DateTime.Now.ToShortDateString");

                                    //wenn nicht timer ... sondern time benutzt wird
                                    if ((Strings.InStr(1, InLine, "time", CompareMethod.Binary) != Strings.InStr(1, InLine, "timer", CompareMethod.Binary)))
                                    {
                                        // time is replaced only when its first occurrence is not
                                        // the start of 'timer'; both InStr tests here are
                                        // case-sensitive, unlike ReplaceToken.
                                        InLine = ReplaceToken(InLine, "time", "DateTime.Now.TimeOfDay.ToString");
                                    }

                                    // Keyword and function swaps, each for whole words outside
                                    // literals: wend closes a While block, exit sub becomes a
                                    // goto, math names gain Math., conversions map to
                                    // System.Convert, and string functions map to the helper
                                    // classes named in the replacements. No replacement holds its
                                    // own token between separators, so ReplaceToken never rewrites
                                    // its own output.
                                    InLine = ReplaceToken(InLine, "wend", "end while");
                                    InLine = ReplaceToken(InLine, "exit sub", "goto MeinSubAusgangLannetec");
                                    InLine = ReplaceToken(InLine, "sin", "Math.Sin");
                                    InLine = ReplaceToken(InLine, "cos", "Math.Cos");
                                    InLine = ReplaceToken(InLine, "tan", "Math.Tan");
                                    InLine = ReplaceToken(InLine, "absh", "Math.Absh");
                                    InLine = ReplaceToken(InLine, "cosh", "Math.Cosh");
                                    InLine = ReplaceToken(InLine, "tanh", "Math.Tanh");
                                    InLine = ReplaceToken(InLine, "asin", "Math.aSin");
                                    InLine = ReplaceToken(InLine, "acos", "Math.aCos");
                                    InLine = ReplaceToken(InLine, "aTn", "Math.aTan");
                                    InLine = ReplaceToken(InLine, "aTn2", "Math.aTan2");
                                    InLine = ReplaceToken(InLine, "sqr", "Math.Sqrt");
                                    InLine = ReplaceToken(InLine, "log", "Math.Log");
                                    InLine = ReplaceToken(InLine, "exp", "Math.Exp");
                                    InLine = ReplaceToken(InLine, "round", "Math.Round");
                                    InLine = ReplaceToken(InLine, "sgn", "Math.Sign");
                                    InLine = ReplaceToken(InLine, "strcomp", "System.String.Compare");
                                    // Randomize and Set are replaced by a space, which removes
                                    // those keywords from the line.
                                    InLine = ReplaceToken(InLine, "Randomize", " ");
                                    InLine = ReplaceToken(InLine, "Set", " ");
                                    InLine = ReplaceToken(InLine, "cbyte", "system.convert.tobyte");
                                    InLine = ReplaceToken(InLine, "cint", "system.convert.toint16");
                                    InLine = ReplaceToken(InLine, "clng", "system.convert.toint32");
                                    InLine = ReplaceToken(InLine, "csng", "system.convert.tosingle");
                                    InLine = ReplaceToken(InLine, "cdbl", "system.convert.tosingle");
                                    InLine = ReplaceToken(InLine, "cstr", "system.convert.tostring");
                                    InLine = ReplaceToken(InLine, "cbool", "System.Convert.ToBoolean");
                                    InLine = ReplaceToken(InLine, "cdate", "System.Convert.ToDateTime");
                                    InLine = ReplaceToken(InLine, "ctime", "System.Convert.ToDateTime");
                                    InLine = ReplaceToken(InLine, "val", "LannetecVB.VBVal");
                                    InLine = ReplaceToken(InLine, "hex", "LannetecVB.VBHex");
                                    InLine = ReplaceToken(InLine, "oct", "LannetecVB.VBOct");
                                    InLine = ReplaceToken(InLine, "trim", "VISAMVB.VBtrim");
                                    InLine = ReplaceToken(InLine, "ltrim", "VISAMVB.VBLtrim");
                                    InLine = ReplaceToken(InLine, "rtrim", "VISAMVB.VBRtrim");
                                    InLine = ReplaceToken(InLine, "right", "VISAMVB.VBRight");
                                    InLine = ReplaceToken(InLine, "left", "VISAMVB.VBLeft");
                                    InLine = ReplaceToken(InLine, "mid", "VISAMVB.VBMid");
                                    InLine = ReplaceToken(InLine, "len", "VISAMVB.VBlen");
                                    InLine = ReplaceToken(InLine, "asc", "VISAMVB.VBAsc");
                                    InLine = ReplaceToken(InLine, "lcase", "VISAMVB.VBlcase");
                                    InLine = ReplaceToken(InLine, "ucase", "VISAMVB.VBucase");
                                    InLine = ReplaceToken(InLine, "strrevers", "VISAMVB.VBstrrevers");
                                    InLine = ReplaceToken(InLine, "space", "VISAMVB.VBSpace");
                                    InLine = ReplaceToken(InLine, "split", "LannetecVB.VBSplit");
                                    InLine = ReplaceToken(InLine, "rnd", "LannetecVB.VBRnd(1)");
                                    InLine = ReplaceToken(InLine, "fix", "LannetecVB.VBFix");

                                    //' Ersetzt Funktion nur wenn sie als eigenes Wort getrennt ist
                                    InLine = ReplaceToken(InLine, "chr", "VISAMVB.VBchr");

                                    InLine = ReplaceToken(InLine, "instr", "VISAMVB.VBInstr");

                                    // These date parts use MyReplace, which matches the exact text
                                    // in any case without any word or literal check.
                                    InLine = MyReplace(InLine, "year(now)", "system.datetime.now.year");
                                    InLine = MyReplace(InLine, "month(now)", "system.datetime.now.month");
                                    InLine = MyReplace(InLine, "day(now)", "system.datetime.now.day");
                                    InLine = MyReplace(InLine, "hour(now)", "system.datetime.now.hour");
                                    InLine = MyReplace(InLine, "minute(now)", "system.datetime.now.minute");
                                    InLine = MyReplace(InLine, "second(now)", "system.datetime.now.second");

                                    InLine = MyReplace(InLine, "year(date)", "system.datetime.now.year");
                                    InLine = MyReplace(InLine, "month(date)", "system.datetime.now.month");
                                    InLine = MyReplace(InLine, "day(date)", "system.datetime.now.day");

                                    sLCaseInLine = Strings.LCase(sLCaseInLine);
                                    // An 'imports ' outside a literal empties the output line and
                                    // saves the lowercased line, to be placed before the whole
                                    // generated source.
                                    iVar = Strings.InStr(sLCaseInLine, "imports ", Microsoft.VisualBasic.CompareMethod.Binary);
                                    if ((iVar > 0) && !IsInString(sLCaseInLine, iVar))
                                    {
                                        InLine = "";

                                        a_Imports.Add(sLCaseInLine);
                                    }

                                    // An 'include ' line is emptied and the text after the keyword
                                    // kept as a file name: 'include common.vb' gives 'common.vb'.
                                    iVar = Strings.InStr(sLCaseInLine, "include ", Microsoft.VisualBasic.CompareMethod.Binary);
                                    if ((iVar > 0) && !IsInString(sLCaseInLine, iVar))
                                    {
                                        InLine = "";
                                        sLCaseInLine = Strings.Trim(Strings.Right(sLCaseInLine, checked(Strings.Len(sLCaseInLine) - iVar - Strings.Len("include"))));
                                        a_Includes.Add(sLCaseInLine);

                                    }

                                    // An 'assembly ' line is emptied and its file name added to
                                    // DLL_List, which SkriptKompilieren adds as a reference.
                                    iVar = Strings.InStr(sLCaseInLine, "assembly ", Microsoft.VisualBasic.CompareMethod.Binary);
                                    if ((iVar > 0) && !IsInString(sLCaseInLine, iVar))
                                    {
                                        InLine = "";
                                        sLCaseInLine = Strings.Trim(Strings.Right(sLCaseInLine, checked(Strings.Len(sLCaseInLine) - iVar - Strings.Len("assembly"))));
                                        DLL_List.Add(sLCaseInLine);
                                    }
                                }

                                if (bo_dbgLineNr)
                                {

                                    // A statement placed before a Case clause would not compile
                                    // inside Select Case, so Case lines are written without the
                                    // prefix.
                                    if (Operators.CompareString(Strings.Left(InLine.Trim().ToLower(), 5), "case ", false) == 0)
                                    {
                                        Skript = Skript + InLine + "\r\n";
                                    }
                                    else
                                    {
                                        // The prefix assigns rk as text to Fehlerstring and calls
                                        // vdf.writeint(999,985,rk) before the statement, all on
                                        // the same output line, so the one-line-per-entry mapping
                                        // still holds.
                                        Skript = Skript + "Fehlerstring=\"" + rk.ToString() + "\":vdf.writeint(999,985," + rk.ToString() + "):" + InLine + "\r\n";
                                    }
                                }
                                else
                                {
                                    Skript = Skript + InLine + "\r\n";
                                }
                            }
                            else
                            {
                                // Short lines still produce an empty output line so the entry
                                // mapping is kept.
                                Skript = Skript + "\r\n";
                            }
                        }
                        else
                        {
                            Skript = Skript + "\r\n";
                        }
                    }
                    catch (Exception)
                    {
                        // Any exception while converting an entry ends the conversion: Ergebnis
                        // names the entry number and its text as stored in a_Lines, and 0 is
                        // returned.
                        Ergebnis = Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject("Converting ERROR in Line " + iCounter2.ToString(), ":"), a_Lines[checked(iCounter2 - 1)]));
                        return 0;
                    }
                }

                // Globalvariablen (Dim xx as Integer)
                for (int zz = a_VariablenMitTypen.Count; zz >= 1; zz = checked(zz + -1))
                {
                    // Walking from last to first while prepending leaves the Dim lines in the
                    // order the variables were found.
                    PV_Variable = ((Vartyp)a_VariablenMitTypen[checked(zz - 1)]);

                    if ((Strings.InStr(PV_Variable.name, ".", CompareMethod.Binary) == 0))
                    {
                        Skript = "Dim " + PV_Variable.name + " As " + PV_Variable.Typ + "\r\n" + Skript;
                    }

                }

                // The offset is 26 plus one for each inferred variable, matching the Dim lines
                // just placed before the body.
                m_iSkriptStartZeile = checked(26 + a_VariablenMitTypen.Count);

                // The body before templating is kept for the debug output files.
                String orginalVarScript = Skript;
                Skript = GeneriereSkriptText(Skript, iSkriptLen, iClassStart, iClassLen, iFunctionAnz, iPaletteLen);
                String b_foo = "";
                
                int iCounter3;
                // Include contents are joined in the order the include lines appeared, each
                // followed by a line break, and replace [@INCLUDE]; an include file that is not
                // found adds an empty line.
                if (a_Includes.Count>0)
                {
                    for (iCounter3 = 0; iCounter3 <=checked( a_Includes.Count - 1); iCounter3 = checked(iCounter3 + 1))
                    {
                        String Command= "";
                        Command=  GetFileContent(Conversions.ToString(a_Includes[iCounter3]), Quelldatei);
                        b_foo += Command + "\r\n";
                    }   
                }

                Skript = Skript.Replace("[@INCLUDE]",  b_foo);

                // check for imports
                if (a_Imports.Count > 0)
                {
                    // Each import is prepended in turn, so the imports end up at the very top in
                    // reverse order of appearance, and the offset grows by one per import.
                    int ImportCounter = 0;
                    for (ImportCounter = 0; ImportCounter <= checked(a_Imports.Count - 1); ImportCounter = checked(ImportCounter + 1))
                    {
                        Skript = Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(a_Imports[ImportCounter], "\r\n"), Skript));

                    }

                    m_iSkriptStartZeile = checked(m_iSkriptStartZeile + a_Imports.Count);

                }

                // On a failed compile the full source is written to skriptdbg.txt in the
                // application folder.
                if (!(SkriptKompilieren(Skript, strZieldatei, ref Ergebnis, temporär)))
                {
                    TextWriter tw = System.IO.File.CreateText(System.IO.Path.Combine(Application.StartupPath, "skriptdbg.txt"));
                    tw.Write(Skript);
                    tw.Close();

                    // When the running assembly is named ScriptCheck, the error text is also
                    // written to Error.txt beside it, and in debug mode the body goes to the
                    // target name plus _ERROR_.txt.
                    if (Assembly.GetExecutingAssembly().GetName().Name == "ScriptCheck")
                    {
                        string ErrorVbOut;
                        ErrorVbOut = Assembly.GetExecutingAssembly().GetModules()[0].FullyQualifiedName;
                        ErrorVbOut = System.IO.Path.GetDirectoryName(ErrorVbOut) + @"\Error.txt";
                        StreamWriter fc = new StreamWriter(ErrorVbOut);
                        fc.Write(Ergebnis);
                        fc.Close();

                        if (debugMode)
                        {
                            StreamWriter fcfc = new StreamWriter(strZieldatei + "_ERROR_.txt");
                            fcfc.Write(orginalVarScript);
                            fcfc.Close();


                        }

                    }
                    else
                    {
                        // Any other host writes the body, in debug mode, to the target name plus
                        // _OUTPUT.txt.
                        if (debugMode)
                        {
                            StreamWriter fcfc = new StreamWriter(strZieldatei + "_OUTPUT.txt");
                            fcfc.Write(orginalVarScript);
                            fcfc.Close();

                        }

                    }

                    return -2;
                }
                else
                {
                    // After a successful compile, debug mode writes the body to the target name
                    // plus _OUTPUT_.txt, and Ergebnis is cleared.
                    if (debugMode)
                    {
                        StreamWriter fc = new StreamWriter(strZieldatei + "_OUTPUT_.txt");
                        fc.Write(orginalVarScript);
                        fc.Close();
                    }
                    Ergebnis = "";
                }

                z = 0;
            }
            catch (Exception exc)
            {

                // Exceptions not handled above are shown in a message box and make the method
                // return -2.
                string srt = exc.ToString();
                Interaction.MsgBox(srt, MsgBoxStyle.Critical, "ERROR VB-BASE-convert !");
                z = -2;

            }
            return z;
        }

        /// <summary>
        /// Compiles the generated VB source into a library at Zielpfad and then moves or deletes
        /// the output. Returns false with Ergebnis set for references not found, compiler
        /// command-line or fatal errors, compile errors, or a failed move; errors inside the rename
        /// step only show a message box and still return true. Compile error texts are appended to
        /// the Ergebnis passed in.
        /// </summary>
        protected static bool SkriptKompilieren(string Skript, string Zielpfad, ref string Ergebnis, bool Temporär = false)
        {
            try
            {

                // Trailing NUL characters are removed; the template text from GeneriereSkriptText
                // ends with one.
                Skript = Skript.TrimEnd('\0');
                m_strScriptErrors = new string[1];

                //' Skript mit VB-Compiler kompilieren und ausführbare Datei erstellen

                CodeDomProvider objCodeCompiler = new VBCodeDom.VBCodeProvider();
                CompilerParameters objCompilerParameters = new CompilerParameters();

                // /nostdlib keeps the compiler from adding its standard references, so System,
                // System.Windows.Forms and Microsoft.VisualBasic are referenced explicitly below.
                objCompilerParameters.CompilerOptions += @"/nostdlib";

                switch (GlobalFile.glbProject.CALROZOVersion)
                {
                    // Kompiliert Script für Compact Framework
                    case CALROZO_Version.CALROZO_DotNetCompactPlus:
                        // The compact version adds /netcf to the options.
                        objCompilerParameters.CompilerOptions += " /netcf";
                        break;
                    default:
                        break;
                }

                objCompilerParameters.CompilerOptions += " /target:library";
                // The escaped quotes let the value Empty reach the compiler in quotes.
                objCompilerParameters.CompilerOptions += " /define:_MYTYPE=\\\"Empty\\\"";

                objCompilerParameters.IncludeDebugInformation = false;

                String sCF_RuntimePath = Application.StartupPath;
                switch (GlobalFile.glbProject.CALROZOVersion)
                {
                    // For the compact version the three base assemblies always come from
                    // CF_Assemblies; whether they exist is checked only by the file test further
                    // down.
                    case CALROZO_Version.CALROZO_DotNetCompactPlus:

                        objCompilerParameters.ReferencedAssemblies.Add(sCF_RuntimePath + @"\CF_Assemblies\System.dll");
                        objCompilerParameters.ReferencedAssemblies.Add(sCF_RuntimePath + @"\CF_Assemblies\System.Windows.Forms.dll");
                        objCompilerParameters.ReferencedAssemblies.Add(sCF_RuntimePath + @"\CF_Assemblies\Microsoft.VisualBasic.dll");

                        break;
                    default:

                        // Other versions take each base assembly from the application folder if
                        // present, else from CF_Assemblies if present there, and add nothing for
                        // it when neither exists.
                        if (!System.IO.File.Exists(sCF_RuntimePath + @"\System.dll"))
                        {
                            if (System.IO.File.Exists(sCF_RuntimePath + @"\CF_Assemblies\System.dll"))
                            {
                                objCompilerParameters.ReferencedAssemblies.Add(sCF_RuntimePath + @"\CF_Assemblies\System.dll");
                            }
                        }
                        else
                        {
                            objCompilerParameters.ReferencedAssemblies.Add(sCF_RuntimePath + @"\System.dll");
                        }

                        if (!System.IO.File.Exists(sCF_RuntimePath + @"\System.Windows.Forms.dll"))
                        {
                            if (System.IO.File.Exists(sCF_RuntimePath + @"\CF_Assemblies\System.Windows.Forms.dll"))
                            {
                                objCompilerParameters.ReferencedAssemblies.Add(sCF_RuntimePath + @"\CF_Assemblies\System.Windows.Forms.dll");
                            }
                        }
                        else
                        {
                            objCompilerParameters.ReferencedAssemblies.Add(sCF_RuntimePath + @"\System.Windows.Forms.dll");
                        }

                        if (!System.IO.File.Exists(sCF_RuntimePath + @"\Microsoft.VisualBasic.dll"))
                        {
                            if (System.IO.File.Exists(sCF_RuntimePath + @"\CF_Assemblies\Microsoft.VisualBasic.dll"))
                            {
                                objCompilerParameters.ReferencedAssemblies.Add(sCF_RuntimePath + @"\CF_Assemblies\Microsoft.VisualBasic.dll");
                            }
                        }
                        else
                        {
                            objCompilerParameters.ReferencedAssemblies.Add(sCF_RuntimePath + @"\Microsoft.VisualBasic.dll");
                        }
                        break;
                }

                // ScriptingInterfaces.dll is always referenced from the application folder.
                objCompilerParameters.ReferencedAssemblies.Add(System.IO.Path.Combine(sCF_RuntimePath, "ScriptingInterfaces.dll"));

                // externe DLL's aus dem Skript
                if (DLL_List.Count > 0)
                {
                    int i;
                    CALROZO_Version version;

                    // Assemblies named by the script follow the same rules: CF_Assemblies for the
                    // compact version, otherwise the application folder, then CF_Assemblies, else
                    // nothing is added.
                    for (i = 0; i <= checked(DLL_List.Count - 1); i = checked(i + 1))
                    {
                        version = GlobalFile.glbProject.CALROZOVersion;

                        if (version == CALROZO_Version.CALROZO_DotNetCompactPlus)
                        {
                            objCompilerParameters.ReferencedAssemblies.Add(sCF_RuntimePath + @"\CF_Assemblies\" + DLL_List[i]);
                        }
                        else if (!(System.IO.File.Exists(sCF_RuntimePath + @"\" + DLL_List[i])))
                        {
                            if (System.IO.File.Exists(sCF_RuntimePath + @"\CF_Assemblies\" + DLL_List[i]))
                            {
                                objCompilerParameters.ReferencedAssemblies.Add(sCF_RuntimePath + @"\CF_Assemblies\" + DLL_List[i]);
                            }
                        }
                        else
                        {
                            objCompilerParameters.ReferencedAssemblies.Add(sCF_RuntimePath + @"\" + DLL_List[i]);

                        }
                    }
                }

                String di = "";
                System.Collections.Specialized.StringEnumerator iEnum = objCompilerParameters.ReferencedAssemblies.GetEnumerator();
                while (iEnum.MoveNext())
                {
                    if (!System.IO.File.Exists(iEnum.Current.ToString()))
                    {
                        di = di + iEnum.Current.ToString() + "\r\n";
                    }
                }

                if (di.Length > 0)
                {
                    di = "LINE 1 : Assemblies not found:\r\n" + di; //' Script Compile Errorstring
                    Ergebnis = di;
                    return false;
                }

                if (System.Reflection.Assembly.GetExecutingAssembly().GetName().Name == "ScriptCheck")
                {
                    objCompilerParameters.OutputAssembly = Zielpfad;
                }
                else
                {
                    objCompilerParameters.OutputAssembly = Zielpfad;
                }

                //' Skript kompilieren und speichern
                CompilerResults objResults = objCodeCompiler.CompileAssemblyFromSource(objCompilerParameters, new string[] { Skript });

                if (objResults.Errors.Count > 0)
                {
                    m_strScriptErrors = new string[checked(objResults.Errors.Count - 1 + 1)];
                }

                // The raw compiler output is checked first: a line holding the German phrase for a
                // command-line error or for a fatal error becomes the whole Ergebnis and the
                // method returns false.
                System.Collections.Specialized.StringEnumerator i2 = objResults.Output.GetEnumerator();
                while (i2.MoveNext())
                {
                    String s1 = Conversions.ToString(i2.Current);
                    if (Strings.InStr(s1, "Befehlszeilenfehler", Microsoft.VisualBasic.CompareMethod.Binary) != 0)
                    {
                        //' Wenn Argument error..
                        Ergebnis = s1;
                        return false;

                    }

                    if (Strings.InStr(s1, "Schwerwiegender Fehler", Microsoft.VisualBasic.CompareMethod.Binary) != 0)
                    {
                        //' schwerwiegender Fehler
                        Ergebnis = s1;

                        return false;
                    }
                }

                int i3;
                for (i3 = 0; i3 <= checked(objResults.Errors.Count - 1); i3 = checked(i3 + 1))
                {

                    CompilerError cerr = objResults.Errors[i3];
                    // Warnings are skipped; each error adds a tab-terminated text to Ergebnis, and
                    // the source is split on line feeds once per error to look up header lines.
                    if (cerr.IsWarning) continue;
                    string[] aSkriptZeilen = Strings.Split(Skript, "\n", -1, CompareMethod.Binary);
                    // iZeile is cerr.Line - m_iSkriptStartZeile + 1; below 1 the error lies in the
                    // lines counted by the offset, before the converted entries, and is labelled
                    // HEADER ERROR with the raw compiler line.
                    int iZeile = checked(cerr.Line - m_iSkriptStartZeile + 1);

                    if (iZeile < 1)
                    {
                        // Fehler im Rahmen vor dem eigentlichen Skript
                        Ergebnis = Ergebnis + " HEADER ERROR " + cerr.Line.ToString() + ": " + cerr.ErrorText;
                        if (cerr.Line < aSkriptZeilen.Length)
                        {
                            // When cerr.Line is within range, the split source entry at index
                            // cerr.Line is added to the message.
                            Ergebnis = Ergebnis + " : " + aSkriptZeilen[cerr.Line];
                        }
                        Ergebnis = Ergebnis + "\t";
                    }
                    else
                    {
                        Ergebnis = Ergebnis + "Line " + Conversions.ToString(checked(cerr.Line - m_iSkriptStartZeile)) + ": " + cerr.ErrorText + "\t";
                    }

                }

                // Errors also holds the warnings; only errors fail the compile.
                if (objResults.Errors.HasErrors)
                {
                    // A compile with errors also deletes any existing file named like the output
                    // with '.dll' replaced by '.scc'; failures there are ignored and false is
                    // returned.
                    try
                    {
                        File.Delete(objCompilerParameters.OutputAssembly.Replace(@".dll", @".scc"));
                    }
                    catch (Exception)
                    {
                    }

                    return false;
                }

                // After a clean compile a leftover Zielpfad plus '_ERROR_.txt' is removed,
                // ignoring failures.
                if (System.IO.File.Exists(Zielpfad + "_ERROR_.txt"))
                {
                    try
                    {
                        System.IO.File.Delete(Zielpfad + "_ERROR_.txt");
                    }
                    catch (Exception)
                    {
                    }
                }

                //' kompilierte Datei in SCC umbenennen

                try
                {

                    // For a Zielpfad in folder P named s1, newFilename is P\DotNet\s1.SCC and
                    // originalFilename is Zielpfad with '.dll' appended; a name with two
                    // extensions loses both through the second GetFileNameWithoutExtension.
                    string path = System.IO.Path.GetDirectoryName( Zielpfad);
                    string filename = System.IO.Path.GetFileNameWithoutExtension(Zielpfad);

                    string newFilename = System.IO.Path.Combine(path, "DotNet", System.IO.Path.GetFileNameWithoutExtension(filename) + ".SCC");

                    string originalFilename = Zielpfad + ".dll";

 
                    // With a DotNet folder next to the target, an existing .SCC of that name is
                    // deleted first, even for a temporary compile.
                    if (System.IO.Directory.Exists(System.IO.Path.Combine(path, "DotNet")))
                    {
                        
                        if (File.Exists(newFilename))
                            File.Delete(newFilename);

                        // A temporary compile keeps no output: the compiled file is deleted and
                        // deletion errors are ignored.
                        if (Temporär == true)
                        {
                            try
                            {
                                File.Delete(originalFilename);
                            }
                            catch (Exception)
                            {
                            }
                        }
                        else
                        {
                            try
                            {
                                // Otherwise the compiled file is moved into DotNet as .SCC; a
                                // failed move puts its message into Ergebnis and returns false.
                                File.Move(originalFilename, newFilename);
                            }
                            catch (Exception moveExc)
                            {
                                Ergebnis = moveExc.Message;
                                return false;
                            }

                            try
                            {
                                // Löschen von evtl. temporären Dateien
                                String deleteDLLPath = System.IO.Path.Combine(path, "DotNet");

                                // After a successful move, all tmp___*.SCC files in DotNet are
                                // deleted, with errors ignored.
                                string[] dirs = Directory.GetFiles(deleteDLLPath, "tmp___*.SCC");

                                for (int x = 0; x < dirs.Length; x++)
                                {
                                    string someFile = dirs[x];
                                    File.Delete(someFile);
                                }
                            }
                            catch (Exception)
                            {
                            }
                        }
                    }
                    else
                    {
                        // Without a DotNet folder, ScriptCheck deletes the compiled file; any
                        // other host deletes an old .scc beside the output and renames the output
                        // to that .scc name when the output exists.
                        if (System.Reflection.Assembly.GetExecutingAssembly().GetName().Name == "ScriptCheck")
                        {
                            File.Delete(originalFilename);
                        }
                        else
                        {
                            File.Delete(objCompilerParameters.OutputAssembly.Replace(".dll", ".scc"));
                            if (File.Exists(objCompilerParameters.OutputAssembly))
                                File.Move(objCompilerParameters.OutputAssembly, objCompilerParameters.OutputAssembly.Replace(".dll", ".scc"));
                        }
                    }
                }
                catch (Exception exc)
                {
                    // Errors in the rename step only show a message box; the method still goes on
                    // to return true.
                    string err = exc.ToString();
                    Interaction.MsgBox("Error vb compile \r\n" + err, MsgBoxStyle.OkOnly);
                }


                return true;
            }
            catch (Exception)
            {
                //Failure
                Interaction.MsgBox("Catch error compile script", MsgBoxStyle.OkOnly);
                // Any other exception shows a message box and returns false, with Ergebnis as it
                // was at that point.
                return false;
            }
        }


        /// <summary>
        /// Reports whether the 1-based Position falls inside a double-quoted literal: quotes are
        /// counted from the start, a count of two drops back to 0, and the answer is taken when the
        /// scan reaches Position. The quote at Position itself is counted first, so an opening
        /// quote counts as inside and a closing one as outside. Position 0 or past the end gives
        /// false. Example: in x = "a:b" the colon at 7 follows one quote, so true.
        /// </summary>
        public bool IsInString(string strZeile, int Position)
        {
            int anfuehrung = 0;
            bool IsString = false;

            for (int i = 1; i <= Strings.Len(strZeile); i++)
            {
                if (Operators.CompareString(Strings.Mid(strZeile, i, 1), "\"", false) == 0)
                {
                    anfuehrung = checked(anfuehrung + 1);
                    if (anfuehrung == 2)
                    {
                        anfuehrung = 0;
                    }
                }

                if (i == Position & anfuehrung == 1)
                {
                    IsString = true;
                    break;
                }
            }
            return IsString;
        }

        /// <summary>
        /// Accepts a string made only of digits, '+', '-' and '.', in any order: '-1.5' and '1.2.3'
        /// both pass, 'x+1' fails at its first character, and a string with no characters passes
        /// because the loop never runs.
        /// </summary>
        protected static bool IsNum(string b)
        {
            for (int i = 1; i <= b.Length; i++)
            {
                string s = Strings.Mid(b, i, 1);
                if (Operators.CompareString(s, "1", false) != 0)
                {
                    if (Operators.CompareString(s, "2", false) == 0)
                    {
                        continue;
                    }

                    if (Operators.CompareString(s, "3", false) == 0)
                    {
                        continue;
                    }

                    if (Operators.CompareString(s, "4", false) == 0)
                    {
                        continue;
                    }

                    if (Operators.CompareString(s, "5", false) == 0)
                    {
                        continue;
                    }

                    if (Operators.CompareString(s, "6", false) == 0)
                    {
                        continue;
                    }

                    if (Operators.CompareString(s, "7", false) == 0)
                    {
                        continue;
                    }

                    if (Operators.CompareString(s, "8", false) == 0)
                    {
                        continue;
                    }

                    if (Operators.CompareString(s, "9", false) == 0)
                    {
                        continue;
                    }

                    if (Operators.CompareString(s, "0", false) == 0)
                    {
                        continue;
                    }

                    if (Operators.CompareString(s, "-", false) == 0)
                    {
                        continue;
                    }

                    if (Operators.CompareString(s, "+", false) == 0)
                    {
                        continue;
                    }

                    if (Operators.CompareString(s, ".", false) == 0)
                    {
                        continue;
                    }
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// True when B occurs anywhere in the letter string, so a single ASCII letter passes while
        /// a digit or accented letter does not. A longer B passes only as a run of letters in that
        /// exact order: 'abc' is true and 'ba' false.
        /// </summary>
        protected static bool IsAlpha(string B)
        {
            string s = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ";

            if (Strings.InStr(1, s, B, CompareMethod.Binary) != 0)
            {
                return true;
            }
            return false;
        }



        /// <summary>
        /// CompareMethod.Text makes the match case-insensitive. Unlike ReplaceToken it replaces
        /// every occurrence with no word-boundary or literal check, so the text inside quotes is
        /// rewritten too.
        /// </summary>
        protected string MyReplace(string instring, string ErsetzeString, string Zuersetzen)
        {
            return Strings.Replace(instring, ErsetzeString, Zuersetzen, 1, -1, CompareMethod.Text);
        }

        // Token ist Funktionsname
        // Ersatz ist der neue Text

        protected static string ReplaceToken(string strZeile, string Token, string Ersatz)
        {
            // Matching ignores case because both the token and the searched copy are lowercased,
            // while the rebuilt line keeps the casing of everything outside the match.
            Token = Token.ToLower();

            int i = 1;
            int iPos = 1;

            while (iPos > 0)
            {
                // Each search runs on a fresh lowercase copy of the current line, so positions
                // stay valid after earlier replacements changed its length.
                iPos = Strings.InStr(i, strZeile.ToLower(), (Token), CompareMethod.Binary);

                if (iPos > 0)
                {
                    int i_iSonderprfIsToken;
                    // IsToken is started at iPos, so it judges exactly this occurrence and returns
                    // iPos or 0.
                    i_iSonderprfIsToken = IsToken(strZeile, Token, iPos);
                    //'Einige Funktionen verbergen sich in Argumentnamen und wir müssen prüfen
                    //'ob das gefundene Zeichen wirklich ein Funktionsname ist
                    if (i_iSonderprfIsToken != 0)
                    {
                        try
                        {
                            string rs;
                            // The rebuilt line is the text before the match, the replacement, and
                            // whatever follows the token. 'y = sqr(x)' with token 'sqr' at 5
                            // becomes 'y = Math.Sqrt(x)': four characters before, the replacement,
                            // then the last three, '(x)'.
                            rs = Strings.Left(strZeile, i_iSonderprfIsToken - 1);
                            rs = rs + Ersatz;

                            // When nothing follows the token, the line ends with the replacement.
                            if (strZeile.Length - i_iSonderprfIsToken - Token.Length + 1 > 0)
                            {
                                rs = rs + Strings.Right(strZeile, strZeile.Length - i_iSonderprfIsToken - Token.Length + 1);
                            }
                            else
                            {
                                i_iSonderprfIsToken = 1;
                            }

                            strZeile = rs;

                        }
                        catch (Exception irgendwannerschossmichmaltod)
                        {
                            // A failure while rebuilding leaves the line unchanged; the VB project
                            // error is set and cleared so it does not linger in Err.
                            ProjectData.SetProjectError(irgendwannerschossmichmaltod);
                            ProjectData.ClearProjectError();
                        }

                    }

                    // The next search starts one past the match in the updated line, which now
                    // holds the replacement there; since replacements never hold their token
                    // between separators, the loop cannot rewrite its own output and ends when
                    // InStr returns 0.
                    i = checked(iPos + 1);
                }
            }

            return strZeile;

        }

        /// <summary>
        /// Returns the 1-based position of Token starting at Start when it lies outside quotes and
        /// is bounded on both sides by a space, comma, parenthesis, "=", "&amp;", "+", "-", "/" or
        /// the line edge. Otherwise returns 0. The character after the token is checked whenever one
        /// follows it.
        /// </summary>
        protected static int IsToken(string strZeile, string Token, int Start)
        {

            // bShowError becomes true when a neighbour of the match is not a separator; it is the
            // only thing that turns a found match outside quotes into 0.
            bool bShowError = false;

            string m_Test = strZeile.ToLower();

            if (Start == 0)
            {
                Start = 1;
            }

            // Only the first occurrence at or after Start is judged; a later bounded occurrence is
            // not looked for here, which ReplaceToken covers by searching again from the next
            // position.
            int m_Position = Strings.InStr(Start, m_Test, Token.ToLower(), CompareMethod.Binary);

            if (m_Position > 0)
            {
                int temp = 0;
                // Quote parity counts every quote up to and including the first character of the
                // match; an odd count means the match lies in a literal and 0 is returned.
                for (int i = 1; i <= m_Position; i = checked(i + 1))
                {

                    if (Operators.CompareString(Strings.Mid(m_Test, i, 1), "\"", false) == 0)
                    {
                        temp = checked(temp + 1);
                        if (temp >= 2)
                        {
                            temp = 0;
                        }
                    }
                }

                if (temp == 0)
                {
                    // A match at the very start of the line has no preceding character, so the
                    // line edge counts as a boundary.
                    if (checked(m_Position - 1) > 0)
                    {
                        string str;

                        str = Strings.Mid(m_Test, checked(m_Position - 1), 1);

                        string s = str;

                        if ((Operators.CompareString(s, " ", false) != 0))
                        {
                            if ((Operators.CompareString(s, ",", false) == 0))
                            {
                            }
                            // Do Nothing!
                            else if ((Operators.CompareString(s, "(", false) == 0))
                            {
                            }
                            else if ((Operators.CompareString(s, ")", false) == 0))
                            {
                            }
                            else if ((Operators.CompareString(s, "=", false) == 0))
                            {
                            }
                            else if ((Operators.CompareString(s, "&", false) == 0))
                            {
                            }
                            else if ((Operators.CompareString(s, "+", false) == 0))
                            {
                            }
                            else if ((Operators.CompareString(s, "-", false) == 0))
                            {
                            }
                            else if ((Operators.CompareString(s, "/", false) == 0))
                            {
                            }
                            else
                            {
                                bShowError = true;
                            }

                        }
                    }

                    //' Ist das Zeichen nach dem Token ein Trenner?
                    if (m_Test.Length >= (m_Position + Strings.Len(Token)))
                    {
                        string r_Rightstr;
                        // A token that ends the line skips this test. For 'sin' in 'x=sin(a)' the
                        // preceding '=' and the following '(' are both separators, so 3 is
                        // returned; in 'x=asin(a)' the first 'sin' has 'a' before it, so the
                        // result is 0.
                        r_Rightstr = Strings.Mid(m_Test, checked(m_Position + Strings.Len(Token)), 1);

                        string x = r_Rightstr;
                        if ((Operators.CompareString(x, " ", false) != 0))
                        {
                            if ((Operators.CompareString(x, ",", false) == 0))
                            {
                            }
                            // Do Nothing!!!
                            else if ((Operators.CompareString(x, "(", false) == 0))
                            {
                            }
                            else if ((Operators.CompareString(x, ")", false) == 0))
                            {
                            }
                            else if ((Operators.CompareString(x, "=", false) == 0))
                            {
                            }
                            else if ((Operators.CompareString(x, "&", false) == 0))
                            {
                            }
                            else if ((Operators.CompareString(x, "+", false) == 0))
                            {
                            }
                            else if ((Operators.CompareString(x, "-", false) == 0))
                            {
                            }
                            else if ((Operators.CompareString(x, "/", false) == 0))
                            {
                            }
                            else
                            {
                                bShowError = true;
                            }

                        }
                    }

                    if (bShowError == false)
                    {
                        return m_Position;
                    }
                }

            }

            return (0);
        }

        /// <summary>
        /// Returns the text of an include file, trying Filename as given, then in the folder of the
        /// script file Quelldatei, then in the folder of the running assembly's first module; when
        /// none exists it returns an empty string, so that include adds nothing to the script.
        /// </summary>
        private string GetFileContent(string Filename, string Quelldatei)
        {
            if (!(System.IO.File.Exists(Filename)))
            {
                String Pfad2 = System.IO.Path.GetDirectoryName(Quelldatei) + @"\";
                Pfad2 = Pfad2 + Filename;

                if (!(System.IO.File.Exists(Pfad2)))
                {

                    String sHelpPath;
                    sHelpPath = System.Reflection.Assembly.GetExecutingAssembly().GetModules()[0].FullyQualifiedName;
                    sHelpPath = System.IO.Path.GetDirectoryName(sHelpPath) + @"\" + Filename;
                    if (!(System.IO.File.Exists(sHelpPath)))
                    {
                        return @"";
                    }
                    else
                    {
                        Filename = sHelpPath;
                    }
                }
                else
                {
                    Filename = Pfad2;
                }
            }
            String sOut = @"";
            FileStream fs = new FileStream(Filename, FileMode.Open, FileAccess.Read);
            // The buffer holds exactly fs.Length bytes and is filled by a single Read call;
            // Encoding.Default decodes it the same way the script file itself is decoded.
            Byte[] b = new Byte[(int)(fs.Length - 1) + 1];
            fs.Read(b, 0, (int)(fs.Length));
            fs.Close();
            sOut = Encoding.Default.GetString(b);
            return sOut;
        }

        // Methode erstellt ein Skript welches zur ausführung übergeben wird.
        protected static string GeneriereSkriptText(string Skript, int Timeout, int Modus, int VDF_Gruppe, int VDF_PV, int VDF_Offset)
        {
            // Loads the script template from an embedded resource and fills its placeholders. Any
            // failure, including a resource that is not found, where GetManifestResourceStream
            // returns null and fs.Length throws, gives an empty string.
            try
            {
                String scriptDummyFilename = @"";
                scriptDummyFilename = Assembly.GetExecutingAssembly().GetName().Name + @".ScriptBody.txt";
                // The resource is looked up under this fixed name, whatever the running assembly
                // is called.
                scriptDummyFilename= @"ValvoTra.ScriptBody.txt";
                System.IO.Stream fs = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(scriptDummyFilename);
                // The buffer is one byte longer than the stream, so the decoded text ends with a
                // NUL character; SkriptKompilieren trims trailing NULs from the final source,
                // which keeps it away from the compiler.
                Byte[] b = new Byte[(int)fs.Length + 1];
                fs.Read(b, 0, (int)(fs.Length));

                String line = Encoding.Default.GetString(b);
                // The caller passes its five header numbers in file order, so TIMEOUT gets the
                // first, SKRIPTNAME and MODUS both get the second, VDF_GR the third, VDF_PV the
                // fourth and VDF_OFFSET the fifth.
                line = line.Replace(@"[@SKRIPTNAME]", Convert.ToString(Modus));

                line = line.Replace(@"[@TIMEOUT]", Convert.ToString(Timeout));
                line = line.Replace(@"[@MODUS]", Convert.ToString(Modus));
                line = line.Replace(@"[@VDF_GR]", Convert.ToString(VDF_Gruppe));
                line = line.Replace(@"[@VDF_PV]", Convert.ToString(VDF_PV));
                line = line.Replace(@"[@VDF_OFFSET]", Conversions.ToString(VDF_Offset));
                // The script body goes in last, so placeholder-like text inside it is not touched
                // by the calls above; [@INCLUDE] is left for the caller to fill.
                line = line.Replace(@"[@SKRIPT]", Skript);
                return line;
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }


        /// <summary>
        /// Name and inferred VB type of an implicitly declared variable. As a struct it is compared
        /// by value, field by field, so ArrayList.Contains finds an entry only when name and type
        /// both match.
        /// </summary>
        private struct Vartyp
        {
            public string name;
            public string Typ;
        }
    }
}
