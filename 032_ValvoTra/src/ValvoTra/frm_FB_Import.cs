/*
 * Lists the function blocks of a project's FB.XML so the user can pick a project to import them
 * from. On load the dialog restores its saved state and column widths, translates its texts, and
 * fills the project combo with sibling directories of the current project that contain a
 * DotNet\FB.XML larger than 55 bytes. Choosing a project, either in the combo or through the "..."
 * dialog, runs Fill_DGV. Fill_DGV parses the file into tFB_LIST with Load_FB_XML_from_Project and
 * then renders it with Fill_dgv_FB_List. The OK button is enabled only when at least one row
 * results. On closing, the form state is saved, and the column widths go to VSettings.xml under
 * ValvoTra_Settings/FB_Settings, keyed by column name.
 */
using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    public partial class frm_FB_Import
    {
        /// <summary>
        /// Parsed function blocks keyed by their int NR, holding structFB values. It is created in
        /// the constructor and cleared at the start of every parse. Because it is sorted, the grid
        /// lists blocks in ascending NR order, and Add throws on a repeated NR.
        /// </summary>
        public SortedList tFB_LIST;

        private void frm_FB_Import_FormClosed(object sender, FormClosedEventArgs e)
        {
                    
        }

        private void frm_FB_Import_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Runs on every close, including Cancel, so the window state and column widths persist
            // whatever button ended the dialog.
            GlobalFile.SaveFormState(this, "");
            SaveCellWidths();
        }

        /// <summary>
        /// The order matters: widths are restored and texts translated before the combo is filled,
        /// because filling it selects the current project and loads the grid.
        /// </summary>
        private void frm_FB_Import_Load(object sender, EventArgs e)
        {
            // Form laden
            GlobalFile.LoadFormState(this, "");
            // Widths are matched by column Name, not header text, so translating the headers
            // afterwards does not affect the lookup.
            LoadCellWidths();

            // Formtexte übersetzen
            foreach (Control _Control in Controls)
                _Control.Text = GlobalFile.Language.GetString(_Control.Text);
            // The loop above only reaches the form's direct children, so the group box caption is
            // translated but the button and combo inside it keep their designer text; this line
            // then translates the window title.
            Text = GlobalFile.Language.GetString(Text);

            // Designer header texts such as "*FB" act as language keys and are replaced by their
            // translation.
            foreach (DataGridViewColumn _Column in dgv_FB_List.Columns)
                _Column.HeaderCell.Value = GlobalFile.Language.GetString(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(_Column.HeaderCell.Value));

            // Repo nach FBs durchsuchen

            // Übergeordnetes Verzeichnis des aktuellen Projektes ermitteln
            string rootDir = GlobalFile.glbProject.Path.Substring(0, GlobalFile.glbProject.Path.LastIndexOf(@"\"));
            // Alle Unterverzeichnisse

            string[] dirs = System.IO.Directory.GetDirectories(rootDir);
            // rootDir is the current project path cut at its last backslash, i.e. its parent: for
            // C:\Proj\A every directory under C:\Proj is checked, the current project included. A
            // path without any backslash makes LastIndexOf return -1 and Substring throw, and this
            // handler has no catch.
            for (int i = 0, loopTo = dirs.Length - 1; i <= loopTo; i++)
            {
                // Wenn es ein Verzeichnis "DotNet" gibt, gibt es auch ein FB.XML
                if (System.IO.Directory.Exists(dirs[i] + @"\DotNet") == true)
                {
                    // Only the DotNet folder itself is listed, so an FB.XML in a deeper subfolder
                    // is not found.
                    var filesInDir = Directory.GetFiles(dirs[i] + @"\DotNet");
                    foreach (string file in filesInDir)
                    {
                        // The name is lowered before an exact comparison, so FB.XML, fb.xml or
                        // Fb.Xml all match.
                        if (string.Compare(Path.GetFileName(file).ToLower(), "fb.xml", false) == 0)
                        {
                            System.IO.FileInfo _FileInfo = new System.IO.FileInfo(file);
                            // Only the file length is tested here; the content is not parsed until
                            // a project is chosen.
                            if (_FileInfo.Length <= 55L)
                            {
                                // FB.XML ist Leer! > Leere FB_Datei überspringen
                            }
                            else
                            {
                                // The item is the project directory, not the file path; Fill_DGV
                                // later appends \DotNet\FB.XML to it.
                                cmbProject.Items.Add(dirs[i]);
                            }

                            // Stops at the first matching file, so each directory is added to the
                            // combo at most once.
                            break;
                        }
                    }
                }
            }

            // FindString returns the first item that begins with the given text, ignoring case. If
            // no item starts with the current project path, it returns -1 and nothing is selected.
            // A sibling such as C:\Proj\A2 could match C:\Proj\A if it is listed first. A
            // successful selection raises SelectedIndexChanged and so loads the grid.
            cmbProject.SelectedIndex = cmbProject.FindString(GlobalFile.glbProject.Path);
        }

        /// <summary>
        /// Writes each grid column's current width into VSettings.xml. Settings outside FB_Settings
        /// are kept, because the existing document is loaded, extended and saved whole.
        /// </summary>
        private void SaveCellWidths()
        {
            string VSettingsFile;
            // The separator is added only when SysPath lacks one: "C:\Sys" and "C:\Sys\" both give
            // C:\Sys\VSettings.xml.
            if (GlobalFile.SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()))
            {
                // vollständiger Dateiname von VSettings.xml
                VSettingsFile = GlobalFile.SysPath + @"VSettings.xml";
            }
            else
            {
                // vollständiger Dateiname von VSettings.xml
                VSettingsFile = GlobalFile.SysPath + @"\VSettings.xml";
            }

            var xmlDoc = new XmlDocument();
            XmlNode Element_FB_Settings = null;
            XmlNode Element_ColumnName = null;
            try
            {
                // An existing file is extended in place; otherwise a new document is built from
                // scratch in the else branch.
                if (File.Exists(VSettingsFile))
                {
                    // VSettings.xml wird geöffnet.
                    xmlDoc.Load(VSettingsFile);
                    XmlNode Root = xmlDoc["ValvoTra_Settings"];
                    // If the file exists but has no ValvoTra_Settings root, Element_FB_Settings
                    // stays null. The loop below then throws, and the general catch reports it.
                    if (Root != null)
                    {
                        // Knoten: FB_Settings
                        Element_FB_Settings = Root["FB_Settings"];
                        // Adds FB_Settings when a settings file from another part of the program
                        // does not have it yet.
                        if (Element_FB_Settings == null)
                        {
                            Element_FB_Settings = Root.AppendChild(xmlDoc.CreateElement("FB_Settings"));
                        }
                    }
                }
                else
                {
                    // VSettings.xml wird neu angelegt.
                    var Root = xmlDoc.AppendChild(xmlDoc.CreateElement("ValvoTra_Settings"));
                    // A new file gets the same ValvoTra_Settings/FB_Settings layout that
                    // LoadCellWidths expects.
                    Element_FB_Settings = Root.AppendChild(xmlDoc.CreateElement("FB_Settings"));
                }

                // Durchlaufen aller Columns vom DataGridView
                foreach (DataGridViewColumn _Column in dgv_FB_List.Columns)
                {
                    // Knoten-Element für die Spalte suchen anhand der Column-Name Eigenschaft
                    Element_ColumnName = Element_FB_Settings[_Column.Name];
                    // The element name is the column's Name (e.g. FB_Nr1), so renaming a column in
                    // the designer leaves its old width orphaned and starts the new one from the
                    // designer default. The width is stored as plain integer text, e.g. "53".
                    if (Element_ColumnName == null)
                    {
                        // Knoten-Element für die Spalte neu anlegen
                        Element_ColumnName = Element_FB_Settings.AppendChild(xmlDoc.CreateElement(_Column.Name));
                    }

                    // Spaltenbreite im Inhalt speichern
                    Element_ColumnName.InnerText = _Column.Width.ToString();
                }

                // VSettings.xml auf der Festplatte speichern
                xmlDoc.Save(VSettingsFile);
            }
            catch (UnauthorizedAccessException aException)
            {
                // Access errors, such as a read-only file or folder, are logged and reported with
                // a dedicated message, and the form still closes.
                GlobalFile.WriteToErrorLog(aException.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
            }
            catch (Exception eException)
            {
                // Any other failure, such as malformed XML or the missing root noted above, is
                // logged and reported, and the file is left unchanged.
                GlobalFile.WriteToErrorLog(eException.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
            }
        }

        /// <summary>
        /// Reads widths saved by SaveCellWidths. Path.Combine produces the same file name as
        /// SaveCellWidths' manual joining.
        /// </summary>
        private void LoadCellWidths()
        {
            // vollständiger Dateiname von VSettings.xml
            string VSettingsFile = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
            try
            {
                if (File.Exists(VSettingsFile))
                {
                    // VSettings.xml wird geöffnet.
                    XmlDocument xmlDoc = new XmlDocument();
                    xmlDoc.Load(VSettingsFile);
                    XmlNode Root = xmlDoc["ValvoTra_Settings"];
                    // Both levels must be present; otherwise the designer widths stay unchanged.
                    if (Root != null && Root["FB_Settings"] != null)
                    {
                        // Conversion.Val reads the leading number of the text ("200" gives 200,
                        // "abc" gives 0), and the rounded value is cast with overflow checking. A
                        // failure on one column ends the loop, so the columns after it keep their
                        // designer widths.
                        XmlNode Element_FB_Settings = Root["FB_Settings"];
                        // Durchlaufen aller Columns vom DataGridView
                        foreach (DataGridViewColumn _Column in dgv_FB_List.Columns)
                        {
                            // Wenn es ein Knoten-Element für die Spalte gibt
                            if (Element_FB_Settings[_Column.Name] != null)
                                // dann lies die Spaltenbreite aus dem Inhalt
                                dgv_FB_List.Columns[_Column.Name].Width = checked((int)Math.Round(Conversion.Val(Element_FB_Settings[_Column.Name].InnerText)));
                        }
                    }
                }
            }
            catch (UnauthorizedAccessException aException)
            {
                // Load errors are only logged with no message box, so the dialog still opens with
                // designer widths.
                GlobalFile.WriteToErrorLog(aException.ToString());
            }
            catch (Exception eException)
            {
                GlobalFile.WriteToErrorLog(eException.ToString());
            }
        }


        // Neues Projekt öffnen
        private void btnSelectProject_Click(object sender, EventArgs e)
        {
            // Lets the user browse for a project that is not among the scanned siblings.
            var _Dialog = new frmProjektDialog(DialogMode.ImportFB);
            if (_Dialog.ShowDialog() == DialogResult.OK)
            {
                string newFilePath = Path.Combine(_Dialog.FilePath, _Dialog.FileName);
                // The path is added even if the combo already holds it, so the same project can
                // appear twice.
                cmbProject.Items.Add(newFilePath);
                // Selecting the item raises SelectedIndexChanged, which loads that project's
                // blocks into the grid.
                cmbProject.SelectedItem = newFilePath;
            }
        }

        // Wenn neues Projekt gewählt wurde
        private void cmbProject_SelectedIndexChanged(object sender, EventArgs e)
        {
            // With a DropDownList combo, Text is the selected item, i.e. a project directory path.
            string _FilePath = cmbProject.Text;
            Fill_DGV(_FilePath);
        }

        public void Fill_DGV(string ProjektDirectory)
        {
            // For "C:\Proj\B" this gives C:\Proj\B\DotNet\FB.XML.
            string _Path = ProjektDirectory + @"\DotNet\FB.XML";


            try
            {
                // Disabled first, so OK stays off when parsing fails or produces no visible rows.
                btnOK.Enabled = false;
                Load_FB_XML_from_Project(_Path);
                DataGridView _DGV = dgv_FB_List;
                _DGV.SuspendLayout();
                _DGV.Rows.Clear();
                Fill_dgv_FB_List();
                // Rows, not tFB_LIST entries, decide this: blocks with NR 0 or less are parsed but
                // not shown, and a list holding only those leaves OK disabled.
                if (_DGV.Rows.Count > 0)
                    btnOK.Enabled = true;
                _DGV.ResumeLayout();
                _DGV = null;
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Parses one FB.XML into tFB_LIST. Each FB node is kept only when its TYP matches the
        /// Filename of an entry in GlobalFile.fb_Types_List, whose descriptive data is then merged
        /// in. A missing file leaves the list empty, and any exception is shown and ends the parse.
        /// </summary>
        public void Load_FB_XML_from_Project(string file)
        {
            // These two variables are reused for every FB and P node. Fields that a later node
            // does not set keep the previous node's values, e.g. an FB without DESCRIPTION
            // inherits the prior block's text.
            structFB _FB = default;
            PV_Struct _PV_Parameter = default;
            try
            {
                // Cleared before the existence check, so a missing file also results in an empty
                // grid.
                tFB_LIST.Clear();
                if (File.Exists(file))
                {
                    var xmlDoc = new XmlDocument();
                    xmlDoc.Load(file);
                    var root = xmlDoc.DocumentElement;
                    var nodesInRoot = root.ChildNodes;
                    foreach (XmlNode _Node in nodesInRoot)
                    {
                        var nodesInChild = _Node.ChildNodes;
                        // Element names are compared in upper case, so "fb" and "FB" are treated
                        // alike; unknown root children are ignored.
                        switch (_Node.Name.ToUpper() ?? "")
                        {
                            case "FB":
                                {
                                    // Fresh 256-slot arrays per FB keep parameter slots from the
                                    // previous block out of this one; valid slot indices are 0 to
                                    // 255.
                                    _FB.In_Parameter = new PV_Struct[256];
                                    _FB.Out_Parameter = new PV_Struct[256];
                                    if (nodesInChild.Count > 0)
                                    {
                                        foreach (XmlNode _ParameterNode in nodesInChild)
                                        {
                                            var attribs = _ParameterNode.ChildNodes;
                                            switch (_ParameterNode.Name.ToUpper() ?? "")
                                            {
                                                case "NR":
                                                    {
                                                        // A failed parse sets NR to 0, and such a block is
                                                        // later hidden by the NR > 0 filter in
                                                        // Fill_dgv_FB_List.
                                                        int.TryParse(_ParameterNode.InnerText, out _FB.NR);
                                                        break;
                                                    }

                                                case "DESCRIPTION":
                                                    {
                                                        _FB.Description_Private = _ParameterNode.InnerText;
                                                        break;
                                                    }

                                                case "TYP":
                                                    {
                                                        _FB.Typ = _ParameterNode.InnerText;
                                                        // An empty TYP only triggers a message; parsing
                                                        // continues, but the block is kept only if some type
                                                        // entry also has an empty Filename.
                                                        if (_FB.Typ.Length < 1)
                                                        {
                                                            Interaction.MsgBox("Filename for FB missing in FB.XML FILE!", MsgBoxStyle.OkOnly);
                                                        }

                                                        break;
                                                    }

                                                case "TRIGGER":
                                                    {
                                                        int.TryParse(_ParameterNode.InnerText, out _FB.Trigger);
                                                        break;
                                                    }

                                                case "TRIGGER_BEDINGUNG":
                                                    {
                                                        _FB.Trigger_Bedingung = _ParameterNode.InnerText;
                                                        break;
                                                    }

                                                case "TIMEOUT":
                                                    {
                                                        int.TryParse(_ParameterNode.InnerText, out _FB.Timeout);
                                                        break;
                                                    }

                                                case "DEACTIVATED":
                                                    {
                                                        // Only "true" or "false" in any casing parse;
                                                        // anything else yields false, i.e. the block counts
                                                        // as active.
                                                        bool.TryParse(_ParameterNode.InnerText, out _FB.Deaktiviert);
                                                        break;
                                                    }

                                                // IN and OUT share the same parsing, and each P
                                                // child describes one parameter slot; the parent
                                                // name decides the target array below.
                                                case "IN":
                                                case "OUT":
                                                    {
                                                        if (attribs.Count > 0)
                                                        {
                                                            foreach (XmlNode sk in attribs)
                                                            {
                                                                if (string.Compare(sk.Name.ToUpper(), "P", false) == 0)
                                                                {
                                                                    var _PV_PARAMETER_Attrib = sk.ChildNodes;
                                                                    // Only the preset fields are reset per P. GR, PV,
                                                                    // Offset, Anzahl and VariablenTyp carry over from
                                                                    // the previous P when a P omits them.
                                                                    _PV_Parameter.Vorgabe = 0;
                                                                    _PV_Parameter.sVorgabe = "";
                                                                    // -1 marks a P with no NR child, which is then
                                                                    // dropped. An NR that fails to parse becomes 0
                                                                    // instead and lands in slot 0.
                                                                    int _PV_NR = -1;
                                                                    foreach (XmlNode pv in _PV_PARAMETER_Attrib)
                                                                    {
                                                                        switch (pv.Name.ToUpper() ?? "")
                                                                        {
                                                                            case "NR":
                                                                                {
                                                                                    int.TryParse(pv.InnerText, out _PV_NR);
                                                                                    break;
                                                                                }

                                                                            case "GR":
                                                                                {
                                                                                    int.TryParse(pv.InnerText, out int argresult);
                                                                                    // The checked casts throw on out-of-range values (GR
                                                                                    // "300", or OFF above 32767). The outer catch then
                                                                                    // reports the error and stops parsing the rest of
                                                                                    // the file.
                                                                                    _PV_Parameter.GR = checked((byte)argresult);
                                                                                    break;
                                                                                }

                                                                            case "PV":
                                                                                {
                                                                                    int.TryParse(pv.InnerText, out int argresult1);
                                                                                    _PV_Parameter.PV = checked((byte)argresult1);
                                                                                    break;
                                                                                }

                                                                            case "OFF":
                                                                                {
                                                                                    int.TryParse(pv.InnerText, out int argresult2);
                                                                                    _PV_Parameter.Offset = checked((short)argresult2);
                                                                                    break;
                                                                                }

                                                                            case "ANZ":
                                                                                {
                                                                                    int.TryParse(pv.InnerText, out int argresult3);
                                                                                    _PV_Parameter.Anzahl = checked((short)argresult3);
                                                                                    break;
                                                                                }

                                                                            case "VAR":
                                                                                {
                                                                                    int.TryParse(pv.InnerText, out int argresult4);
                                                                                    _PV_Parameter.VariablenTyp = checked((byte)argresult4);
                                                                                    break;
                                                                                }

                                                                            case "PRE":
                                                                                {
                                                                                    try
                                                                                    {
                                                                                        // Unlike the other fields, the preset has its own
                                                                                        // catch: an out-of-range value such as 40000 leaves
                                                                                        // Vorgabe at 0 instead of ending the parse.
                                                                                        int.TryParse(pv.InnerText, out int argresult5);
                                                                                        _PV_Parameter.Vorgabe = checked((short)argresult5);
                                                                                    }
                                                                                    catch (Exception)
                                                                                    {
                                                                                    }

                                                                                    // The raw text is kept whatever the numeric result,
                                                                                    // so non-numeric presets survive in sVorgabe.
                                                                                    _PV_Parameter.sVorgabe = pv.InnerText;
                                                                                    break;
                                                                                }
                                                                        }
                                                                    }

                                                                    // The bounds match the 256-slot arrays; P entries
                                                                    // outside 0 to 255, or with no NR, are silently
                                                                    // skipped.
                                                                    if (_PV_NR > -1 & _PV_NR < 256)
                                                                    {
                                                                        switch (_ParameterNode.Name.ToUpper() ?? "")
                                                                        {
                                                                            case "IN":
                                                                                {
                                                                                    // The slot is chosen by NR, so two P entries with
                                                                                    // the same NR overwrite each other while the counter
                                                                                    // still counts both.
                                                                                    _FB.In_Parameter[_PV_NR] = _PV_Parameter;
                                                                                    // These counters are not reset between FBs, but for
                                                                                    // every block that is kept they are replaced by the
                                                                                    // type entry's values in the lookup below.
                                                                                    _FB.In_ParameterLength = checked(_FB.In_ParameterLength + 1);
                                                                                    break;
                                                                                }

                                                                            case "OUT":
                                                                                {
                                                                                    _FB.Out_Parameter[_PV_NR] = _PV_Parameter;
                                                                                    _FB.Out_ParameterLength = checked(_FB.Out_ParameterLength + 1);
                                                                                    break;
                                                                                }
                                                                        }
                                                                    }
                                                                }
                                                            }
                                                        }

                                                        break;
                                                    }
                                            }
                                        }
                                    }

                                    // **Beschreibungstexte laden:
                                    bool _Exist = false;
                                    // The lookup compares Typ with the type's Filename ignoring
                                    // case, and the first match wins.
                                    foreach (structFB _FB_ in GlobalFile.fb_Types_List)
                                    {
                                        if (string.Compare(_FB.Typ.ToLower(), _FB_.Filename.ToLower(), false) == 0)
                                        {
                                            _FB.In_Parameter_Description = new string[_FB_.In_Parameter_Description.Length - 1 + 1];
                                            // Arrays are reference types, so the block ends up
                                            // sharing the type entry's description, type and
                                            // optional arrays; changes made through either one are
                                            // visible in both.
                                            _FB.In_Parameter_Description = _FB_.In_Parameter_Description;
                                            _FB.In_Parameter_Type = new string[_FB_.In_Parameter_Type.Length - 1 + 1];
                                            _FB.In_Parameter_Type = _FB_.In_Parameter_Type;
                                            _FB.In_Parameter_Optional = new int[_FB_.In_Parameter_Optional.Length - 1 + 1];
                                            _FB.In_Parameter_Optional = _FB_.In_Parameter_Optional;
                                            _FB.Out_Parameter_Description = new string[_FB_.Out_Parameter_Description.Length - 1 + 1];
                                            _FB.Out_Parameter_Description = _FB_.Out_Parameter_Description;
                                            _FB.Out_Parameter_Type = new string[_FB_.Out_Parameter_Type.Length - 1 + 1];
                                            _FB.Out_Parameter_Type = _FB_.Out_Parameter_Type;
                                            _FB.Out_Parameter_Optional = new int[_FB_.Out_Parameter_Optional.Length - 1 + 1];
                                            _FB.Out_Parameter_Optional = _FB_.Out_Parameter_Optional;
                                            _FB.Description = _FB_.Description;
                                            _FB.In_ParameterLength = _FB_.In_ParameterLength;
                                            _FB.Out_ParameterLength = _FB_.Out_ParameterLength;
                                            _FB.Trigger_MUST = _FB_.Trigger_MUST;
                                            _FB.Vendor = _FB_.Vendor;
                                            _FB.Copyright = _FB_.Copyright;
                                            _FB.Version = _FB_.Version;
                                            _FB.DateCreated = _FB_.DateCreated;
                                            _FB.Kategorie = _FB_.Kategorie;
                                            _Exist = true;
                                            break;
                                        }
                                    }

                                    // Blocks whose type is unknown are dropped without notice. A
                                    // repeated NR makes Add throw, which ends the parse and leaves
                                    // only the blocks added so far.
                                    if (_Exist is true)
                                        tFB_LIST.Add(_FB.NR, _FB);
                                    break;
                                }

                            // LANGUAGE nodes are recognised but carry nothing used by this dialog.
                            case "LANGUAGE":
                                {
                                    break;
                                }
                        }
                    }

                    nodesInRoot = null;
                    root = null;
                    xmlDoc = null;
                }
            }
            catch (Exception ex)
            {
                // Errors are only shown, not rethrown, so Fill_DGV goes on to display whatever
                // tFB_LIST held when parsing stopped.
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Renders tFB_LIST into the grid. An empty Filter admits every block; otherwise a block is
        /// shown when the filter occurs in its NR digits or, ignoring case, in its description or
        /// type. For example, "12" matches NR 112. Only blocks with NR above 0 get a row, and
        /// Fill_DGV always passes no filter.
        /// </summary>
        private void Fill_dgv_FB_List(string Filter = "")
        {
            try
            {
                DataGridView _DGV = dgv_FB_List;
                _DGV.SuspendLayout();
                _DGV.Rows.Clear();
                // Values come in key order, so rows are sorted by ascending NR.
                foreach (structFB _FB in tFB_LIST.Values)
                {
                    try
                    {
                        bool _add = false;
                        if (Filter.Length < 1)
                            _add = true;
                        // Every check runs even when an earlier one matched, so a null description
                        // or type throws. The inner catch then skips that block entirely, even
                        // with an empty filter.
                        if (Strings.InStr(1, _FB.NR.ToString(), Filter, Constants.vbBinaryCompare) > 0)
                            _add = true;
                        if (Strings.InStr(1, _FB.Description_Private.Trim().ToLower(), Filter.ToLower(), Constants.vbBinaryCompare) > 0)
                            _add = true;
                        if (Strings.InStr(1, _FB.Typ.ToLower(), Filter.ToLower(), Constants.vbBinaryCompare) > 0)
                            _add = true;
                        if (_add && _FB.NR > 0)
                        {
                            int _index = _DGV.Rows.Add();
                            // Columns 0 to 5 follow the designer order: number, description, FB
                            // type, trigger, first input and category. The format "00" pads to two
                            // digits: 7 becomes "07", and 123 stays "123".
                            _DGV[0, _index].Value = Strings.Format(_FB.NR, "00");
                            _DGV[1, _index].Value = _FB.Description_Private.Trim();
                            _DGV[2, _index].Value = _FB.Typ;
                            string _TriggerString = "";
                            _TriggerString = GetTriggerStringforIndex(_FB.Trigger);
                            // Only trigger code 2 carries a condition, which is appended after the
                            // translated label with a single space.
                            if (_FB.Trigger == 2)
                                _TriggerString = _TriggerString + " " + _FB.Trigger_Bedingung;
                            _DGV[3, _index].Value = _TriggerString;
                            try
                            {
                                _TriggerString = "";
                                // The input column shows only parameter slot 0, formatted by
                                // MakeStringFromPV; any failure leaves the cell empty.
                                if (_FB.In_Parameter != null)
                                    _TriggerString = GlobalFile.MakeStringFromPV(new PVADR(_FB.In_Parameter[0].GR, _FB.In_Parameter[0].PV, _FB.In_Parameter[0].Offset, _FB.In_Parameter[0].Anzahl, 0));
                            }
                            catch (Exception)
                            {
                            }

                            _DGV[4, _index].Value = _TriggerString;
                            // Setzen wenn FB nicht aktiv ist
                            if (_FB.Deaktiviert)
                            {
                                // Deactivated blocks are tinted light red in cells 0 to 4; the
                                // category cell keeps its default colour.
                                for (int i = 0; i <= 4; i++)
                                    _DGV[i, _index].Style.BackColor = Color.FromArgb(255, 120, 120);
                            }
                            else
                            {
                                for (int i = 0; i <= 4; i++)
                                {
                                    _DGV[i, _index].Style.BackColor = Color.White;
                                }
                            }

                            try
                            {
                                _TriggerString = "";
                                _TriggerString = _FB.Kategorie;
                                _DGV[5, _index].Value = _TriggerString;
                            }
                            catch (Exception)
                            {
                            }

                            _index += 1;
                        }
                    }
                    catch (Exception)
                    {
                    }
                }

                _DGV.ResumeLayout();
                _DGV = null;
            }
            catch (Exception ex)
            {
                // Only errors outside the per-block catch reach here, such as a failure in the
                // grid itself.
                Interaction.MsgBox("ERROR Fill_dgv_list:\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Maps a trigger code to its translated label. Codes 1 to 15 and 30 to 37 are known.
        /// </summary>
        private string GetTriggerStringforIndex(int Index)
        {
            switch (Index)
            {
                case 1:
                    {
                        // FB_Zyklisch
                        return GlobalFile.Language.GetString("*FB_Zyklisch");
                    }

                case 2:
                    {
                        // FB_VDF_BEDINGUNG
                        return GlobalFile.Language.GetString("*FB_VDF_BEDINGUNG");
                    }

                case 3:
                    {
                        // FB_Sekuendlich
                        return GlobalFile.Language.GetString("*FB_Sekuendlich");
                    }

                case 4:
                    {
                        // FB_Sekuendlich_10
                        return GlobalFile.Language.GetString("*FB_Sekuendlich_10");
                    }

                case 5:
                    {
                        // FB_Minütlich
                        return GlobalFile.Language.GetString("*FB_Minütlich");
                    }

                case 6:
                    {
                        // FB_Minütlich_5
                        return GlobalFile.Language.GetString("*FB_Minütlich_5");
                    }

                case 7:
                    {
                        // FB_Minütlich_10
                        return GlobalFile.Language.GetString("*FB_Minütlich_10");
                    }

                case 8:
                    {
                        // FB_Minütlich_15
                        return GlobalFile.Language.GetString("*FB_Minütlich_15");
                    }

                case 9:
                    {
                        // FB_Stündlich
                        return GlobalFile.Language.GetString("*FB_Stündlich");
                    }

                case 10:
                    {
                        // FB_Tageswechsel
                        return GlobalFile.Language.GetString("*FB_Tageswechsel");
                    }

                case 11:
                    {
                        // FB_TagesAbschluss
                        return GlobalFile.Language.GetString("*FB_TagesAbschluss");
                    }

                case 12:
                    {
                        // FB_Wochenwechsel
                        return GlobalFile.Language.GetString("*FB_Wochenwechsel");
                    }

                case 13:
                    {
                        // FB_Monatswechsel
                        return GlobalFile.Language.GetString("*FB_Monatswechsel");
                    }

                case 14:
                    {
                        // FB_Jahreswechsel
                        return GlobalFile.Language.GetString("*FB_Jahreswechsel");
                    }

                case 15:
                    {
                        // FB_Uhrzeit
                        return GlobalFile.Language.GetString("*FB_Uhrzeit");
                    }

                case 30:
                    {
                        // FB_Bildwechsel
                        return GlobalFile.Language.GetString("*FB_Bildwechsel");
                    }

                case 31:
                    {
                        // FB_Startabgeschlossen
                        return GlobalFile.Language.GetString("*FB_Startabgeschlossen");
                    }

                case 32:
                    {
                        // FB_Beenden
                        return GlobalFile.Language.GetString("*FB_Beenden");
                    }

                case 33:
                    {
                        // FB_FehlerCALROZO
                        return GlobalFile.Language.GetString("*FB_FehlerCALROZO");
                    }

                case 34:
                    {
                        // FB_Feldeingabe
                        return GlobalFile.Language.GetString("*FB_Feldeingabe");
                    }

                case 35:
                    {
                        // FB_LayerÄnderung
                        return GlobalFile.Language.GetString("*FB_LayerÄnderung");
                    }

                case 36:
                    {
                        // FB_VDF_BEDINGUNG_Steigend
                        return GlobalFile.Language.GetString("*FB_VDF_BEDINGUNG_Steigend");
                    }

                case 37:
                    {
                        // FB_VDF_BEDINGUNG_Fallend
                        return GlobalFile.Language.GetString("*FB_VDF_BEDINGUNG_Fallend");
                    }
            }

            // Any other code, including 0 and 16 to 29, leaves the trigger column blank.
            return "";
        }
    }
}
