/*
 * Holds the CALROZO INI settings as strings, reads them from an INI file, exposes them to the
 * custom property grid, and writes them back as INI text. LoadFromFile splits the file into lines,
 * tracks the current section, and passes each key/value pair to ParseLine, which stores it in the
 * private backing fields. The grid properties read and write those same fields. StoreSettings
 * builds the output from one Get* method per section, and each of these methods reads the fields
 * and omits any key whose value is null or empty. The usual call order is: construct, call
 * LoadFromFile, edit through the properties, then call StoreSettings, which needs
 * GlobalFile.glbProject to be set.
 */
using System;
using System.Linq;
using System.Text;
using System.IO;
using System.ComponentModel;
using System.Drawing.Design;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
    /// <summary>
    /// Every setting is kept as raw text, with no typing or validation. Any conversion to numbers
    /// or positions is left to whoever reads the properties.
    /// </summary>
    public class CALROZOSettings
    {
        // Nachfolgende Implementierung mußte geschrieben werden, da Property Grid Text bei Kategorie-Namen verlangt
        #region Implementation
        private String _ProtCSVSeparator;
        /// <summary>
        /// Port and MGDB keys have the same name in several sections, so separate fields such as
        /// _ProtPort and _MeldeProtPort, or _ProtMGDB, _LogMGDB and _MeldeProtMGDB, are filled
        /// according to the section in which the key appears.
        /// </summary>
        private String _ProtPort;
        private String _ProtMGDB;
        private String _LogMGDB;
        private String _VKK1;
        private String _VKK2;
        private String _VKK3;
        private String _VKK4;
        private String _VKK5;
        /// <summary>
        /// _DateiWahlSize and _NumEingabeSize both come from a key named Groesse, and the section
        /// decides which field receives it.
        /// </summary>
        private String _DateiWahlSize;
        private String _NumEingabeSize;
        private String _MeldeProtPort;
        private String _MeldeProtParam;
        private String _MeldeProtMGDB;
        private String _MeldeStatFormat;
        private String _StatusLeisteXPos;
        private String _StatusLeisteYPos;
        private String _ScriptKey;
        private String _DBRepErrorMode;
        private String _StorageMemory;
        private String _StartProject;
        private String _Reboot;
        private String _DRANETRAError;
        private String _CALROZOWindowXOffset;
        private String _CALROZOWindowRahmen;
        #endregion

        #region Protokollierung
        /// <summary>
        /// Most category and display-name arguments are keys starting with "*" that are handed to
        /// the custom grid attributes. The VKK entries pass plain names instead.
        /// </summary>
        [CustomPropertyGrid.customCategory("*CALROZO_Prot")]
        [CustomPropertyGrid.DisplayName("*CALROZO_CSVSeparator")]
        public String Protokollierung_CSVSeperator 
        {
            get { return _ProtCSVSeparator; }
            // Setters store the value exactly as given, without trimming. Null and empty are
            // accepted, and either one makes StoreSettings leave the key out.
            set { if (value != this._ProtCSVSeparator) _ProtCSVSeparator = value; }
        }

        [CustomPropertyGrid.customCategory("*CALROZO_Prot")]
        [CustomPropertyGrid.DisplayName("*CALROZO_Port")]
        public String Protokollierung_Port 
        {
            get { return _ProtPort; }
            // Loaded only from a Port key inside a section named Protokollierung, compared without
            // regard to case.
            set { if (value != this._ProtPort) _ProtPort = value; }
        }

        [CustomPropertyGrid.customCategory("*CALROZO_Prot")]
        [CustomPropertyGrid.DisplayName("*CALROZO_MGDB")]
        public String Protokollierung_MGDB 
        {
            get { return _ProtMGDB; }
            set { if (value != this._ProtMGDB) _ProtMGDB = value; }
        }
        #endregion

        #region Log
        /// <summary>
        /// Written under the header [LOG]. Because the loader compares section names in upper case,
        /// headers such as [Log] also match when reading.
        /// </summary>
        [CustomPropertyGrid.customCategory("*CALROZO_Log")]
        [CustomPropertyGrid.DisplayName("*CALROZO_MGDB")]
        public String Log_MGDB       
        {
            get { return _LogMGDB; }
            set { if (value != this._LogMGDB) _LogMGDB = value; }
        }
        #endregion

        #region VKK32_BitPV
        /// <summary>
        /// The VKK1 to VKK5 keys are read from whatever section they appear in, because ParseLine
        /// does not check the category for them.
        /// </summary>
        [CustomPropertyGrid.customCategory("*CALROZO_VKK32BitPV")]
        [CustomPropertyGrid.DisplayName("VKK1")]
        public String VKK1          
        {
            get { return _VKK1; }
            set { if (value != this._VKK1) _VKK1 = value; }
        }

        [CustomPropertyGrid.customCategory("*CALROZO_VKK32BitPV")]
        [CustomPropertyGrid.DisplayName("VKK2")]
        public String VKK2
        {
            get { return _VKK2; }
            set { if (value != this._VKK2) _VKK2 = value; }
        }

        [CustomPropertyGrid.customCategory("*CALROZO_VKK32BitPV")]
        [CustomPropertyGrid.DisplayName("VKK3")]
        public String VKK3          
        {
            get { return _VKK3; }
            set { if (value != this._VKK3) _VKK3 = value; }
        }

        [CustomPropertyGrid.customCategory("*CALROZO_VKK32BitPV")]
        [CustomPropertyGrid.DisplayName("VKK4")]
        public String VKK4          
        {
            get { return _VKK4; }
            set { if (value != this._VKK4) _VKK4 = value; }
        }

        [CustomPropertyGrid.customCategory("*CALROZO_VKK32BitPV")]
        [CustomPropertyGrid.DisplayName("VKK5")]
        public String VKK5          
        {
            get { return _VKK5; }
            set { if (value != this._VKK5) _VKK5 = value; }
        }
        #endregion

        #region DateiAuswahl
        /// <summary>
        /// Saved as key Groesse under [DateiAuswahl]. On load it is accepted only when the section
        /// name, uppercased, is DATEIAUSWAHL.
        /// </summary>
        [CustomPropertyGrid.customCategory("*CALROZO_DateiWahl")]
        [CustomPropertyGrid.DisplayName("*CALROZO_Size")]
        public String Dateiauswahl_Größe        
        {
            get { return _DateiWahlSize; }
            set { if (value != this._DateiWahlSize) _DateiWahlSize = value; }
        }
        #endregion region

        #region NumerischeEingabe
        /// <summary>
        /// Saved as key Groesse under [NumerischeEingabe]. On load it is accepted only when the
        /// section name, uppercased, is NUMERISCHEEINGABE.
        /// </summary>
        [CustomPropertyGrid.customCategory("*CALROZO_NumEingabe")]
        [CustomPropertyGrid.DisplayName("*CALROZO_Size")]
        public String NumerischeEingabe_Größe   
        {
            get { return _NumEingabeSize; }
            set { if (value != this._NumEingabeSize) _NumEingabeSize = value; }
        }
        #endregion

        #region MeldeProtokoll
        /// <summary>
        /// Read from a Port key in the Meldeprotokoll section. The writer emits the header
        /// [Meldeprotokoll], and the loader matches it as MELDEPROTOKOLL.
        /// </summary>
        [CustomPropertyGrid.customCategory("*CALROZO_MeldeProt")]
        [CustomPropertyGrid.DisplayName("*CALROZO_Port")]
        public String MeldeProtokoll_Port       
        {
            get { return _MeldeProtPort; }
            set { if (value != this._MeldeProtPort) _MeldeProtPort = value; }
        }

        /// <summary>
        /// The Parameter key is taken from any section, unlike Port and MGDB in the same group.
        /// </summary>
        [CustomPropertyGrid.customCategory("*CALROZO_MeldeProt")]
        [CustomPropertyGrid.DisplayName("*CALROZO_Param")]
        public String MeldeProtokoll_Parameter  
        {
            get { return _MeldeProtParam; }
            set { if (value != this._MeldeProtParam) _MeldeProtParam = value; }
        }

        [CustomPropertyGrid.customCategory("*CALROZO_MeldeProt")]
        [CustomPropertyGrid.DisplayName("*CALROZO_MGDB")]
        public String MeldeProtokoll_MGDB       
        {
            get { return _MeldeProtMGDB; }
            set { if (value != this._MeldeProtMGDB) _MeldeProtMGDB = value; }
        }
        #endregion

        #region MeldeStatistik
        /// <summary>
        /// Stored under [Meldestatistik] as Format. The loader accepts a Format key from any
        /// section.
        /// </summary>
        [CustomPropertyGrid.customCategory("*CALROZO_MeldeStat")]
        [CustomPropertyGrid.DisplayName("*CALROZO_Format")]
        public String MeldeStatistik_Format     
        {
            get { return _MeldeStatFormat; }
            set { if (value != this._MeldeStatFormat) _MeldeStatFormat = value; }
        }
        #endregion

        #region KleineStatusLeiste
        /// <summary>
        /// XPos and YPos are written under [KleineStatusLeiste] but are read from any section.
        /// </summary>
        [CustomPropertyGrid.customCategory("*CALROZO_StatusLeiste")]
        [CustomPropertyGrid.DisplayName("*CALROZO_XPos")]
        public String StatusLeiste_XPos         
        {
            get { return _StatusLeisteXPos; }
            set { if (value != this._StatusLeisteXPos) _StatusLeisteXPos = value; }
        }

        [CustomPropertyGrid.customCategory("*CALROZO_StatusLeiste")]
        [CustomPropertyGrid.DisplayName("*CALROZO_YPos")]
        public String StatusLeiste_YPos         
        {
            get { return _StatusLeisteYPos; }
            set { if (value != this._StatusLeisteYPos) _StatusLeisteYPos = value; }
        }
        #endregion

        #region Licence
        [CustomPropertyGrid.customCategory("*CALROZO_Lig")]
        [CustomPropertyGrid.DisplayName("*CALROZO_ScripKey")]
        public String ScriptKey       
        {
            get { return _ScriptKey; }
            set { if (value != this._ScriptKey) _ScriptKey = value; }
        }
        #endregion

        #region DBReport
        [CustomPropertyGrid.customCategory("*CALROZO_DBRep")]
        [CustomPropertyGrid.DisplayName("*CALROZO_ErrorMode")]
        public String DBReport_ErrorMode   
        {
            get { return _DBRepErrorMode; }
            set { if (value != this._DBRepErrorMode) _DBRepErrorMode = value; }
        }
        #endregion

        #region Speicher
        [CustomPropertyGrid.customCategory("*CALROZO_Mem")]
        [CustomPropertyGrid.DisplayName("*CALROZO_StorageMemory")]
        public String StorageMemory       
        {
            get { return _StorageMemory; }
            set { if (value != this._StorageMemory) _StorageMemory = value; }
        }
        #endregion

        #region Projekt
        /// <summary>
        /// The value is edited with StartProjectEditor, which opens the project dialog and returns
        /// the selected file name. As a side effect, that editor also updates
        /// GlobalFile.startProjectPath. The value is saved as StartProjekt under [Projekt].
        /// </summary>
        [CustomPropertyGrid.customCategory("*CALROZO_Proj")]
        [CustomPropertyGrid.DisplayName("*CALROZO_StartProj")]
        [Editor(typeof(StartProjectEditor), typeof(UITypeEditor))]
        public String StartProject              
        {
            get { return _StartProject; }
            set { if (value != this._StartProject) _StartProject = value; }
        }
        #endregion

        #region Debug
        [CustomPropertyGrid.customCategory("*CALROZO_Debug")]
        [CustomPropertyGrid.DisplayName("*CALROZO_Reboot")]
        public String Debug_Reboot             
        {
            get { return _Reboot; }
            set { if (value != this._Reboot) _Reboot = value; }
        }

        /// <summary>
        /// Written as DRANETRA_Error. On reading, the key name is uppercased, so any spelling that
        /// uppercases to DRANETRA_ERROR matches.
        /// </summary>
        [CustomPropertyGrid.customCategory("*CALROZO_Debug")]
        [CustomPropertyGrid.DisplayName("*CALROZO_vkmerror")]
        public String Debug_DRANETRAError             
        {
            get { return _DRANETRAError; }
            set { if (value != this._DRANETRAError) _DRANETRAError = value; }
        }
        #endregion

        #region CALROZOFenster
        [CustomPropertyGrid.customCategory("*CALROZO_Window")]
        [CustomPropertyGrid.DisplayName("*CALROZO_xoffset")]
        public String CALROZOWindow_XOffset
        {
            get { return _CALROZOWindowXOffset; }
            set { if (value != this._CALROZOWindowXOffset) _CALROZOWindowXOffset = value; }
        }

        [CustomPropertyGrid.customCategory("*CALROZO_Window")]
        [CustomPropertyGrid.DisplayName("*CALROZO_border")]
        public String CALROZOWindow_Rahmen
        {
            get { return _CALROZOWindowRahmen; }
            set { if (value != this._CALROZOWindowRahmen) _CALROZOWindowRahmen = value; }
        }
        #endregion


        #region ctor()
        /// <summary>
        /// All backing fields start as null. Each one stays null until LoadFromFile finds its key
        /// or a property setter assigns it.
        /// </summary>
        public CALROZOSettings() { }

        /// <summary>
        /// The CALROZO_Version argument is accepted but not used, so both constructors leave every
        /// field null until LoadFromFile runs.
        /// </summary>
        public CALROZOSettings(CALROZO_Version CALROZO) { }
        #endregion

        // Einlesen
        public void LoadFromFile(String path)
        {
            // If the file is missing, the method returns without touching any field, so earlier
            // values or nulls remain.
            if (!File.Exists(path))
                // Muß nicht im Hinweis verpackt werden, da es genauso entstehen kann
                return;
            // No field is cleared before parsing, so a key that is absent from the file keeps its
            // current value. Any exception during reading or parsing is caught and ends the load,
            // and the fields assigned up to that point are kept.
            try
            {
                // Einlesen der Datei
                FileStream vokiniFS = new FileStream(path, FileMode.Open, FileAccess.Read);
                // The buffer is sized to the whole file, so the file is decoded in one piece
                // rather than streamed line by line.
                byte[] CALROZOIni = new byte[vokiniFS.Length];
                vokiniFS.Read(CALROZOIni, 0, CALROZOIni.Length);
                vokiniFS.Close();
                // Encoding.Default is also used by StoreSettings, so text written by this class is
                // decoded with the same code page when it is read back.
                String CALROZOInhalt = System.Text.Encoding.Default.GetString(CALROZOIni);
                // Aufsplitten der Linie
                String[] CALROZOLines = CALROZOInhalt.Split('\r');
                // Key lines that come before the first section header are parsed with an empty
                // category. Section-dependent keys such as Port, MGDB and Groesse are then
                // ignored, while keys that do not depend on a section still apply.
                String category = string.Empty;
                // Splitting on '\r' leaves the '\n' of a CRLF pair at the start of the next
                // element. The Trim below removes it, along with any indentation.
                foreach (String lineTmp in CALROZOLines)
                {
                    // Because the line is trimmed first, indented comments and section headers are
                    // still recognised.
                    String tmp = lineTmp.Trim();
                    // Prüfen ob kompletter Kommentar oder aber nur -Kommentar
                    if (tmp.StartsWith("//") || (tmp == String.Empty))     // Kommentar vor CALROZO-Ini
                        continue;
                    // Prüfen ob es sich um eine Kategorie handelt
                    if (tmp.StartsWith("["))
                    {
                        // A bare "[" is skipped and leaves the current category unchanged. For
                        // "[Log]", IndexOf("]") is 4, so Substring(1, 3) gives "Log". For "[Log"
                        // with no closing bracket, the rest of the line is used, which is also
                        // "Log". Text after "]" is ignored.
                        if (tmp.Length > 1)
                        {
                            if (tmp.Contains("]"))
                                category = tmp.Substring(1, tmp.IndexOf("]") - 1).Trim();
                            else
                                category = tmp.Substring(1).Trim();
                        }
                        continue;
                    }
                    // Prüfe ob ein Kommentar hinten angehängt ist
                    String[] lineArr = tmp.Split(new char[] { '=' }, 2);    // Ermitteln des Namens und des Wert 
                    // Because Split is limited to 2 parts, only the first "=" separates name from
                    // value. For example, "Format=a=b" gives value "a=b", and "Port = COM1 // x"
                    // gives value " COM1 ", which ParseLine then trims.
                    if (lineArr.Length == 2 && lineArr[1].Contains("//"))
                        lineArr[1] = lineArr[1].Substring(0, lineArr[1].IndexOf("//"));
                    // A line with no "=" gives a single element and is skipped.
                    if (lineArr.Length < 2)                 // Kommentar hinten dran
                        continue;

                    // Zufällender Werte zu den Eigenschaften
                    ParseLine(category, lineArr);
                }
            }
            catch (Exception exp)
            {
            }
        }
        /// <summary>
        /// Matches the key name without regard to case by uppercasing and trimming it, and trims
        /// the value. Unknown names, and section-dependent names found in an unexpected section,
        /// are ignored. If a key appears more than once, each match overwrites the last, so the
        /// final occurrence wins.
        /// </summary>
        private void ParseLine(String category, String[] line)
        {
            if (line.Length < 2)        // Stimme der Aufbau nicht 
                return;
            // Example: " csv_Trennzeichen " becomes "CSV_TRENNZEICHEN", so the line "
            // csv_Trennzeichen = ; " sets _ProtCSVSeparator to ";".
            String name = line[0].ToUpper().Trim();
            if (name == "CSV_TRENNZEICHEN")
                this._ProtCSVSeparator = line[1].Trim();
            else if (name == "PORT")
            {
                // A Port key in any section other than Protokollierung or Meldeprotokoll is
                // dropped.
                String tmpCat = category.ToUpper();
                if (tmpCat == "PROTOKOLLIERUNG")
                    this._ProtPort = line[1].Trim();
                else if (tmpCat == "MELDEPROTOKOLL")
                    this._MeldeProtPort = line[1].Trim();
            }
            else if (name == "MGDB")
            {
                // The MGDB key fills one of three fields depending on the section: LOG,
                // MELDEPROTOKOLL or PROTOKOLLIERUNG. In any other section it is ignored.
                String tmpCat = category.ToUpper();
                if (tmpCat == "LOG")
                    this._LogMGDB = line[1].Trim();
                else if (tmpCat == "MELDEPROTOKOLL")
                    this._MeldeProtMGDB = line[1].Trim();
                else if (tmpCat == "PROTOKOLLIERUNG")
                    this._ProtMGDB = line[1].Trim();
            }
            else if (name == "PARAMETER")
                this._MeldeProtParam = line[1].Trim();
            else if (name == "VKK1")
                this._VKK1 = line[1].Trim();
            else if (name == "VKK2")
                this._VKK2 = line[1].Trim();
            else if (name == "VKK3")
                this._VKK3 = line[1].Trim();
            else if (name == "VKK4")
                this._VKK4 = line[1].Trim();
            else if (name == "VKK5")
                this._VKK5 = line[1].Trim();
            else if (name == "GROESSE")
            {
                // The Groesse key applies only in DATEIAUSWAHL or NUMERISCHEEINGABE, mirroring the
                // two sections that GetDateiauswahl and GetNumerischeEingabe write.
                String tmpCat = category.ToUpper();
                if (tmpCat == "DATEIAUSWAHL")
                    this._DateiWahlSize = line[1].Trim();
                else if (tmpCat == "NUMERISCHEEINGABE")
                    this._NumEingabeSize = line[1].Trim();
            }
            else if (name == "FORMAT")
                this._MeldeStatFormat = line[1].Trim();
            else if (name == "XPOS")
                this._StatusLeisteXPos = line[1].Trim();
            else if (name == "YPOS")
                this._StatusLeisteYPos = line[1].Trim();
            else if (name == "STORAGEMEMORY")
                this._StorageMemory = line[1].Trim();
            else if (name == "STARTPROJEKT")
                this._StartProject = line[1].Trim();
            else if (name == "REBOOT")
                this._Reboot = line[1].Trim();
            else if (name == "DRANETRA_ERROR")
                this._DRANETRAError = line[1].Trim();
            else if (name == "XOFFSET")
                this._CALROZOWindowXOffset = line[1].Trim();
            else if (name == "RAHMEN")
                this._CALROZOWindowRahmen = line[1].Trim();
        }
        // Schreiben der Schlüsselwerte in die INI-Datei:
        public void StoreSettings()
        {
            // Write errors are passed on to the caller. A failure after the FileStream opens can leave the
            // INI truncated, because FileMode.Create has already emptied it.
            try
            {
                // Sections are emitted in this fixed order. A Get* method returns an empty string
                // when all of its fields are null or empty, so that section, including its header,
                // is left out.
                StringBuilder str = new StringBuilder();
                str.AppendLine(GetInfo());
                str.AppendLine(GetProtokollierung());
                str.AppendLine(GetLog());
                str.AppendLine(GetVKK32BitPV());
                str.AppendLine(GetDateiauswahl());
                str.AppendLine(GetNumerischeEingabe());
                str.AppendLine(GetMeldeProtokoll());
                str.AppendLine(GetMeldeStatistik());
                str.AppendLine(GetStatusLeiste());
                str.AppendLine(GetSpeicher());
                str.AppendLine(GetStartProjekt());
                str.AppendLine(GetDebug());
                str.AppendLine(GetCALROZOFenster());

                // Trim removes the blank lines that empty sections and AppendLine leave behind.
                // Because GetInfo always returns text, CALROZO is never empty here and the file is
                // always written.
                String CALROZO = str.ToString().Trim();
                str = null;
                if (CALROZO != null && CALROZO != String.Empty)
                {
                    // The target is always VisAMVOK.ini in the current project's folder,
                    // regardless of which path was passed to LoadFromFile. FileMode.Create either
                    // creates the file or overwrites an existing one.
                    FileStream iniFS = new FileStream(Path.Combine(GlobalFile.glbProject.Path, "VisAMVOK.ini"), FileMode.Create, FileAccess.Write);
                    // Uses the same Encoding.Default as LoadFromFile, so a save followed by a load
                    // returns the same text, apart from the trimming the parser applies.
                    byte[] CALROZOIni = System.Text.Encoding.Default.GetBytes(CALROZO);
                    iniFS.Write(CALROZOIni, 0, CALROZOIni.Length);
                    CALROZO = null;
                    CALROZOIni = null;
                    iniFS.Close();
                }
            }
            catch (Exception exp)
            { throw; }
        }

        private String GetInfo()
        {
            String Info = "[INFO]\r\nCopyright=Beispiel GmbH, Musterstrasse 1, D-00000 Musterstadt\r\n";
            return Info;
        }
        /// <summary>
        /// This is the pattern the multi-key builders follow: append a key line for each non-empty
        /// field, then insert the section header only if something was appended. Example: if only
        /// _ProtPort is "COM2", the result is "[Protokollierung]\r\nPort=COM2\r\n". If all three
        /// fields are empty, the result is "".
        /// </summary>
        private String GetProtokollierung()
        {
            StringBuilder Erg = new StringBuilder();
            if (this._ProtCSVSeparator != null && _ProtCSVSeparator != String.Empty)
                Erg.AppendLine(@"CSV_Trennzeichen=" + this._ProtCSVSeparator);
            if (this._ProtPort != null && this._ProtPort != String.Empty)
                Erg.AppendLine(@"Port=" + this._ProtPort);
            if (this._ProtMGDB != null && this._ProtMGDB != String.Empty)
                Erg.AppendLine(@"MGDB=" + this._ProtMGDB);

            if (Erg.Length > 0)
                Erg.Insert(0, @"[Protokollierung]" + "\r\n");

            return Erg.ToString();
        }
        /// <summary>
        /// The header [LOG] matches the loader's uppercase LOG comparison, so MGDB lands back in
        /// _LogMGDB.
        /// </summary>
        private String GetLog()
        {
            if (this._LogMGDB != null && this._LogMGDB != String.Empty)
                return @"[LOG]" + "\r\n" + @"MGDB=" + this._LogMGDB + "\r\n";
            else
                return String.Empty;
        }
        /// <summary>
        /// Each VKK key appears only if its field is non-empty. The [VKK32BitPV] header is added
        /// only when at least one key is present, and the loader ignores this header for VKK keys
        /// anyway.
        /// </summary>
        private String GetVKK32BitPV()
        {
            StringBuilder erg = new StringBuilder();
            if (this._VKK1 != null && this._VKK1 != String.Empty)
                erg.AppendLine(@"VKK1=" + this._VKK1);
            if (this._VKK2 != null && this._VKK2 != String.Empty)
                erg.AppendLine(@"VKK2=" + this._VKK2);
            if (this._VKK3 != null && this._VKK3 != String.Empty)
                erg.AppendLine(@"VKK3=" + this._VKK3);
            if (this._VKK4 != null && this._VKK4 != String.Empty)
                erg.AppendLine(@"VKK4=" + this._VKK4);
            if (this._VKK5 != null && this._VKK5 != String.Empty)
                erg.AppendLine(@"VKK5=" + this._VKK5);
            if (erg.Length > 0)
                erg.Insert(0, @"[VKK32BitPV]" + "\r\n");
            return erg.ToString();
        }
        /// <summary>
        /// The key name Groesse is the same one GetNumerischeEingabe writes, so the [DateiAuswahl]
        /// header is what lets ParseLine put it back into the right field.
        /// </summary>
        private String GetDateiauswahl()
        {
            if (this._DateiWahlSize != null && this._DateiWahlSize != String.Empty)
                return @"[DateiAuswahl]" + "\r\n" + @"Groesse=" + this._DateiWahlSize + "\r\n";
            else
                return String.Empty;
        }
        /// <summary>
        /// Written under [NumerischeEingabe], which ParseLine needs in order to route Groesse to
        /// _NumEingabeSize instead of _DateiWahlSize.
        /// </summary>
        private String GetNumerischeEingabe()
        {
            if (this._NumEingabeSize != null && this._NumEingabeSize != String.Empty)
                return @"[NumerischeEingabe]" + "\r\n" + @"Groesse=" + this._NumEingabeSize + "\r\n";
            else
                return String.Empty;
        }
        /// <summary>
        /// The Port and MGDB entries written here are routed back to the Meldeprotokoll fields only
        /// because of the header inserted below. Without it, they would fall under whatever section
        /// came before.
        /// </summary>
        private String GetMeldeProtokoll()
        {
            StringBuilder Erg = new StringBuilder();
            if (this._MeldeProtPort != null && this._MeldeProtPort != String.Empty)
                Erg.AppendLine(@"Port=" + this._MeldeProtPort);
            if (this._MeldeProtParam != null && this._MeldeProtParam != String.Empty)
                Erg.AppendLine(@"Parameter=" + this._MeldeProtParam);
            if (this._MeldeProtMGDB != null && this._MeldeProtMGDB != String.Empty)
                Erg.AppendLine(@"MGDB=" + this._MeldeProtMGDB);

            if (Erg.Length > 0)
                Erg.Insert(0, @"[Meldeprotokoll]" + "\r\n");
            return Erg.ToString();
        }
        /// <summary>
        /// A single-key section: either the header and Format line together, or nothing.
        /// </summary>
        private String GetMeldeStatistik()
        {
            if (this._MeldeStatFormat != null && this._MeldeStatFormat != String.Empty)
                return @"[Meldestatistik]" + "\r\n" + @"Format=" + this._MeldeStatFormat + "\r\n";
            else
                return String.Empty;
        }
        /// <summary>
        /// Writes XPos and YPos under [KleineStatusLeiste]. The header makes no difference when
        /// reading, since the loader takes both keys from any section.
        /// </summary>
        private String GetStatusLeiste()
        {
            StringBuilder Erg = new StringBuilder();
            if (this._StatusLeisteXPos != null && this._StatusLeisteXPos != String.Empty)
                Erg.AppendLine(@"XPos=" + this._StatusLeisteXPos);
            if (this._StatusLeisteYPos != null && this._StatusLeisteYPos != String.Empty)
                Erg.AppendLine(@"YPos=" + this._StatusLeisteYPos);

            if (Erg.Length > 0)
                Erg.Insert(0, @"[KleineStatusLeiste]" + "\r\n");

            return Erg.ToString();
        }
        /// <summary>
        /// Single-key section [Speicher] holding StorageMemory. It is omitted when the value is
        /// null or empty.
        /// </summary>
        private String GetSpeicher()
        {
            if (this._StorageMemory != null && this._StorageMemory != String.Empty)
                return @"[Speicher]" + "\r\n" + @"StorageMemory=" + this._StorageMemory + "\r\n";
            else
                return String.Empty;
        }
        /// <summary>
        /// The key is spelled StartProjekt, matching the parser's STARTPROJEKT branch. The property
        /// is named StartProject.
        /// </summary>
        private String GetStartProjekt()
        {
            if (this._StartProject != null && this._StartProject != String.Empty)
                return @"[Projekt]" + "\r\n" + @"StartProjekt=" + this._StartProject + "\r\n";
            else
                return String.Empty;
        }
        /// <summary>
        /// Writes Reboot and DRANETRA_Error under [Debug]. Both keys are read back from any
        /// section.
        /// </summary>
        private String GetDebug()
        {
            StringBuilder Erg = new StringBuilder();
            if (this._Reboot != null && this._Reboot != String.Empty)
                Erg.AppendLine(@"Reboot=" + this._Reboot);
            if (this._DRANETRAError != null && this._DRANETRAError != String.Empty)
                Erg.AppendLine(@"DRANETRA_Error=" + this._DRANETRAError);

            if (Erg.Length > 0)
                Erg.Insert(0, @"[Debug]" + "\r\n");

            return Erg.ToString();
        }
        /// <summary>
        /// "CALROZO_Fenster" is also never checked by the loader. XOffset and Rahmen are accepted from
        /// any section.
        /// </summary>
        private String GetCALROZOFenster()
        {
            StringBuilder Erg = new StringBuilder();
            if (this._CALROZOWindowXOffset != null && this._CALROZOWindowXOffset != String.Empty)
                Erg.AppendLine(@"XOffset=" + this._CALROZOWindowXOffset);
            if (this._CALROZOWindowRahmen != null && this._CALROZOWindowRahmen != String.Empty)
                Erg.AppendLine(@"Rahmen=" + this._CALROZOWindowRahmen);

            if (Erg.Length > 0)
                Erg.Insert(0, @"[CALROZO_Fenster]" + "\r\n");

            return Erg.ToString();
        }
    }
}
