/*
 * Builds a tree overview of all .sci scripts in a folder. Each script gets one root node showing
 * its trigger address or a cyclic label, the script name and its remark, plus child nodes for each
 * known global name used in the script body. FillTreeView reads each file line by line. It takes
 * fixed header fields by line position and scans every later line for marked global names, which
 * it resolves against the shared GlobalFile.h_GlobalNames table. FormatPV turns group, PV, offset
 * and bit count into the fixed-width column text used by both root and child nodes. Load
 * translates captions and restores the window position, and FormClosing saves it.
 */
using System;
using System.Collections; // für Hashtable
using System.ComponentModel;
using System.IO; // für Directory
using System.Text.RegularExpressions; // für Regex
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class SCRIPT_FRM_Report : System.Windows.Forms.Form
    {
        public SCRIPT_FRM_Report()
        {
            FormClosing += SCRIPT_FRM_Report_FormClosing;
            Load += SCRIPT_FRM_Report_Load;
            // Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent();
        }

        // Füllt den TreeView mit allen Prozessabbildinformationen
        public void FillTreeView(string Pfad)
        {
            string TreeNodeEntry = "";
            // Bemerkung, trigger, Group, PV, Offset and Bitanzahl are declared once for all files,
            // so each keeps its value from an earlier file until the current file reaches the line
            // that sets it.
            string Bemerkung = "";
            bool trigger = false;
            // Per-script set of referenced global names, keyed by lowercased name; it is cleared
            // at the start of each file so root nodes never share children.
            var GlobalNameHash = new Hashtable();
            // Nur der Pfad ohne File
            string BE_Typ = "";

            // Wegen Zeile 3 - Trigger
            int Group = 0;
            int PV = 0;
            int Offset = 0;
            int Bitanzahl = 0;

            // Alle Dateien aus dem Verzeichnis holen
            string[] Files = Directory.GetFiles(Pfad, "*.sci");
            int i = 0;
            // Files are handled in the order Directory.GetFiles returns them, which sets the order
            // of the root nodes.
            while (i < Files.Length)
            {
                string FilenameScript = Files[i];
                // New Scripteintrag im Treeview
                TreeNodeEntry = "";
                // Dateiname ohne Endung übernehmen
                BE_Typ = Path.GetFileNameWithoutExtension(FilenameScript);
                {
                    var withBlock1 = GlobalNameHash;
                    // enthält Globalname & Name
                    withBlock1.Clear();
                    // *****************************************************************************************
                    StreamReader streamReader;
                    // GlobalFile.IsUniCode chooses the encoding: Encoding.Unicode if it returns
                    // true, otherwise Encoding.Default.
                    if (GlobalFile.IsUniCode(FilenameScript))
                    {
                        streamReader = new StreamReader(FilenameScript, System.Text.Encoding.Unicode);
                    }
                    else
                    {
                        streamReader = new StreamReader(FilenameScript, System.Text.Encoding.Default);
                    }
                    // *****************************************************************************************
                    string S = " ";
                    int Linenr = 0;

                    string Globalname;

                    // Das File konnte geöffnet werden
                    while (streamReader.EndOfStream == false)
                    {

                        // Den ersten Wert in die LinienNr holen
                        S = streamReader.ReadLine();
                        // Linenr counts the lines read, so the switch below uses Linenr - 1, the
                        // zero-based line index; the third line of the file is case 2.
                        Linenr = (int)Math.Round(Linenr + 1.0);
                        switch (Linenr - 1) // Deklarationszeilennr.
                        {
                            case 0:
                                {
                                    break;
                                }

                            case 1:  // Versionsnr
                                {
                                    break;
                                }

                            case 2:  // Trigger
                                {
                                    // Only the exact text "1" marks a triggered script, compared
                                    // case-sensitively; any other text, including "1 " with a
                                    // trailing space, counts as cyclic.
                                    if (Operators.CompareString(S, "1", false) == 0)
                                        trigger = true;
                                    else
                                        trigger = false;
                                    break;
                                }

                            case 3:  // PV-Gruppe
                                {
                                    // Header numbers are parsed only for triggered scripts;
                                    // Conversions.ToInteger throws on text that is not a number,
                                    // and nothing here catches it, so FillTreeView stops.
                                    if (trigger)  // Trigger
                                        Group = Conversions.ToInteger(S);
                                    else // Zyklisch
                                        ;

                                    break;
                                }

                            case 4:  // PV
                                {
                                    if (trigger)    // Trigger
                                        PV = Conversions.ToInteger(S);
                                    else // Zyklisch
                                        ;
                                    break;
                                }

                            case 5:  // Offset
                                {
                                    if (trigger)
                                        Offset = Conversions.ToInteger(S);
                                    // Bitanzahl is set to 1 for every script that reaches this
                                    // line, triggered or not; the value at index 6 is never read.
                                    Bitanzahl = 1;

                                    break;
                                }
                            // Bitanzahl
                            case 6:
                                {
                                    break;
                                }
                            // will not use
                            case 7:
                                {
                                    break;
                                }
                            // message
                            case 8:
                                {
                                    break;
                                }

                            case 9: // Daten
                                {
                                    break;
                                }
                            // will not use
                            case 10:
                                {
                                    break;
                                }
                            // will not use
                            case 11:
                                {
                                    break;
                                }
                            // will not use
                            case 12:
                                {
                                    break;
                                }
                            // will not use
                            case 13:
                                {
                                    break;
                                }


                            // will not use
                            case 14:
                                {
                                    break;
                                }

                            case 15: // Bemerkung-Trennung
                                {
                                    // The whole line at index 15 becomes the remark shown after
                                    // the script name.
                                    Bemerkung = S; // Bemerkung
                                    break;
                                }

                            // Every line from index 16 on is treated as body text and scanned for
                            // global names.
                            default:
                                {
                                    // Alle Globalnamen mit Umschließender Markierung aus der restlichen Zeile herausfiltern
                                    // Beispiel: ## Globalname ##
                                    MatchCollection GlobalNames = Regex.Matches(S, GlobalFile.glb_Script_GlobalNamen_Prefix + "[^>]+?" + GlobalFile.glb_Script_GlobalNamen_Suffix);
                                    // The pattern is the prefix, then one or more characters other
                                    // than '>' (as few as possible), then the suffix, so two
                                    // marked names on one line give two matches.
                                    int k = 0;
                                    {
                                        var withBlock2 = GlobalNames;
                                        var loopTo = withBlock2.Count - 1;
                                        for (k = 0; k <= loopTo; k++)
                                        {
                                            // Umhüllende Zeichen entfernen
                                            Globalname = withBlock2[k].Value;
                                            // Strips every "##" and lowercases the rest to form
                                            // the lookup key; "##Pump##" becomes "pump".
                                            Globalname = Globalname.Replace("##", "").ToLower();

                                            // Nur List of unique Globalnames !!
                                            if (GlobalNameHash.ContainsKey(Globalname) == false)
                                            {
                                                // Names missing from GlobalFile.h_GlobalNames are
                                                // dropped without notice. A name already added for
                                                // this script is skipped, so each child appears
                                                // once.
                                                if (GlobalFile.h_GlobalNames.ContainsKey(Globalname))
                                                {
                                                    // Keeps the shared entry so its group, PV, offset,
                                                    // bit count and name can build the child node after
                                                    // the file is read.
                                                    var Entry = Conversions.ToGenericParameter<GlobalFile.h_GlobalNames_Entry>(GlobalFile.h_GlobalNames[Globalname]);
                                                    GlobalNameHash.Add(Globalname, Entry);
                                                }
                                            }
                                        }
                                    }
                                    break;
                                }
                        }
                    }

                    // ********* TreeView befüllen *******************************************************
                    // Als Root Script.SCI
                    if (trigger)   // Trigger
                        TreeNodeEntry = FormatPV(Group, PV, Offset, Bitanzahl) + " " + BE_Typ + "\t\t    " + Bemerkung;
                    else // Zyklisch
                        TreeNodeEntry = GlobalFile.Language.GetString("*frmScriptEditor_Main_rdbCyclic") + "\t\t   " + BE_Typ + "    " + Bemerkung;
                    // Scripts with at least one resolved global name get a root node with
                    // children; the others get a root node with only the header text.
                    if (GlobalNameHash.Count > 0)
                    {
                        // For a triggered script with group 5, PV 12 and offset 3, the root text
                        // begins "  5/ 12/ 3/  1 Pump", followed by tabs and the remark. Children
                        // follow Hashtable value order, which need not match their order in the
                        // script.
                        var RootNode = new TreeNode(TreeNodeEntry);
                        // Unternode globale Prozesswerte
                        foreach (GlobalFile.h_GlobalNames_Entry SubEntry in GlobalNameHash.Values)
                            RootNode.Nodes.Add(FormatPV(SubEntry.GR, SubEntry.PV, SubEntry.Offset, SubEntry.Bitanzahl) + " " + SubEntry.Name);
                        {
                            var withBlock3 = TreeView1;
                            // Nodes are appended without clearing TreeView1, so calling
                            // FillTreeView twice lists every script twice.
                            withBlock3.Nodes.Add(RootNode);
                        }
                    }
                    // Nur Root
                    else
                        TreeView1.Nodes.Add(TreeNodeEntry);
                    // The reader is closed only after the whole file has been read and its nodes
                    // added.
                    streamReader.Close();
                }
                // Math.Round(i + 1.0) simply advances i to the next file.
                i = (int)Math.Round(i + 1.0);
            }
        }

        /// <summary>
        /// Builds "GGG/PPP/OO/BBB". Strings.Right pads each value with leading spaces and keeps
        /// only its last 3, 3, 2 and 3 characters. For example, Gr 5, PV 12, Offset 3 and Bitanzahl
        /// 1 give "  5/ 12/ 3/  1", and a group of 1234 would show as "234".
        /// </summary>
        private string FormatPV(int Gr, int PV, int Offset, int Bitanzahl)
        {
            string Entry = "";


            // Entry Fummel ..
            Entry = Entry + Strings.Right("   " + Gr, 3) + "/";
            Entry = Entry + Strings.Right("   " + PV, 3) + "/";
            // Offset gets only two columns, so offsets of 100 or more lose their leading digits.
            Entry = Entry + Strings.Right("  " + Offset, 2) + "/";
            Entry = Entry + Strings.Right("   " + Bitanzahl, 3);
            return Entry;
        }

        // Pixelposition speichern beim Beenden der Form
        private void SCRIPT_FRM_Report_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Saves the window position so the next Load can restore it.
            GlobalFile.SaveFormState(this, "");
        }

        // Form laden
        private void SCRIPT_FRM_Report_Load(object sender, EventArgs e)
        {
            // Alle Bezeichner übersetzen
            Text = GlobalFile.Language.GetString(Text);
            foreach (Control ctrl in this.Controls)
            {
                {
                    var withBlock = ctrl;
                    // Only the form, its direct controls and their direct children are translated;
                    // deeper controls keep their designer text.
                    withBlock.Text = GlobalFile.Language.GetString(withBlock.Text);
                    foreach (Control ctrl1 in withBlock.Controls)
                    {
                        {
                            var withBlock1 = ctrl1;
                            withBlock1.Text = GlobalFile.Language.GetString(withBlock1.Text);
                        }
                    }
                }
            }

            // Pixelposition laden
            GlobalFile.LoadFormState(this, "");
        }
    }
}
