/*
 * Holds one named style: a set of field prototypes, one per field kind, read from or written to a
 * single file. The file-based constructor calls load, which parses the bytes through
 * GlobalFile.setFieldProperties and copies each record's view settings onto a fixed, ordered list
 * of new prototypes. The path-based constructor instead copies GlobalFile.fieldDefaults. Both
 * paths end in setPreviewDefaults, which assigns preview sizes. setStyle and getStyle reach the
 * prototypes by hard-coded list positions, so they depend on the order that load builds. save
 * writes fixed 316-byte records back, first moving to a new file if Name was changed.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;

namespace ValvoTra {
    
    public class CALLAROFieldStyle {
        
        /// <summary>
        /// Set only on the first real rename, to the name in use before it; save treats a non-null
        /// value as the signal to delete the old file and switch to the new name.
        /// </summary>
        private string _backupName;
        
        private string _name;
        
        private string _filename;
        
        /// <summary>
        /// Prototype list indexed by position; null when load finds no file or an empty file, which
        /// setStyle, getStyle and setPreviewDefaults check for.
        /// </summary>
        private List<Feld> _fieldList;
        
        /// <summary>
        /// Set by the path-based constructor, by a real rename and by setStyle; nothing here resets
        /// it, so save leaves it true.
        /// </summary>
        private bool _changed;
        
        [Browsable(false)]
        public bool Changed {
            get {
                return this._changed;
            }
        }
        
        public string Name {
            get {
                return this._name;
            }
            // A null, blank or case-insensitively equal value is ignored and leaves Changed alone.
            // For example, renaming "Main" to " main " does nothing, while "Alt " stores "Alt" and
            // sets Changed.
            set {
                if (((value != null) 
                            && (!(value.Trim() == string.Empty) 
                            && (string.Compare(value.Trim(), this._name, true) != 0)))) {
                    // Keeps only the first old name, so renaming A to B to C leaves _backupName as
                    // A.
                    if ((this._backupName == null)) {
                        this._backupName = this._name;
                    }
                    this._name = value.Trim();
                    this._changed = true;
                }
            }
        }
        
        [Browsable(false)]
        public string Filename {
            get {
                return this._filename;
            }
        }
        
        [Browsable(false)]
        public List<Feld> Fieldlist {
            get {
                return this._fieldList;
            }
        }
        
        /// <summary>
        /// Builds a new, unsaved style named styleName in folder path; the file is only created on
        /// disk when save is called.
        /// </summary>
        public CALLAROFieldStyle(string path, string styleName) {
            this._changed = false;
            this._backupName = null;
            this._name = styleName;
            this._filename = Path.Combine(path, styleName);
            // Marks the style as changed because its contents exist only in memory until saved.
            this._changed = true;
            this.copyDefaultFields();
        }
        
        /// <summary>
        /// Opens an existing style file; the name is the file name without its extension, and
        /// Changed stays false after loading.
        /// </summary>
        public CALLAROFieldStyle(string filename) {
            this._changed = false;
            this._backupName = null;
            this._name = Path.GetFileNameWithoutExtension(filename);
            this._filename = filename;
            this.load();
        }
        
        /// <summary>
        /// Each default prototype is passed by ref to Feld.ofType, and whatever f then holds is
        /// written back into the default list before Copy is called on that entry with the new
        /// field. The list order therefore follows GlobalFile.fieldDefaults. Any exception is
        /// logged and leaves the list as far as it got, with preview sizes not applied.
        /// </summary>
        private void copyDefaultFields() {
            try {
                this._fieldList = new List<Feld>();
                int i = 0;
                int loopTo = (GlobalFile.fieldDefaults.Count - 1);
                for (i = 0; (i <= loopTo); i = (i + 1)) {
                    Feld f = GlobalFile.fieldDefaults[i];
                    Feld newFeld = Feld.ofType(ref f);
                    GlobalFile.fieldDefaults[i] = f;
                    GlobalFile.fieldDefaults[i].Copy(ref newFeld);
                    this._fieldList.Add(newFeld);
                }
                this.setPreviewDefaults();
            }
            catch (Exception ex) {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
        
        /// <summary>
        /// Fills _fieldList from the style file; a missing, null-named or zero-length file leaves
        /// _fieldList untouched, so a style opened from a missing file has a null list.
        /// </summary>
        private void load() {
            System.IO.FileStream myFile = null;
            byte[] myBuffer = null;
            try {
                // The global change flag is saved here and restored after parsing, so loading a
                // style does not leave it changed; if an exception is thrown first, the restore is
                // skipped.
                bool changed = GlobalFile.ChangeFlag();
                if (((this._filename != null) 
                            && File.Exists(this._filename))) {
                    myFile = new System.IO.FileStream(this._filename, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                    if (((myFile != null) 
                                && (myFile.Length > 0))) {
                        // Buffer size is simply the file length; it is cast to int and read in one
                        // Read call.
                        myBuffer = new byte[((int)((myFile.Length - 1) + 1))];
                        myFile.Read(myBuffer, 0, ((int)(myFile.Length)));
                        // Parses the whole buffer into one Feld per stored record; fl is used only
                        // as the source of settings, not kept.
                        List<Feld> fl = GlobalFile.setFieldProperties(myBuffer, null, null, -1);
                        this._fieldList = new List<Feld>();
                        Feld f;
                        // Recovers RoundCorners from a Left value of 0 to 6 and Effect from a Top
                        // value of 0 to 5; values outside these ranges leave those properties
                        // unchanged.
                        foreach (Feld tempLoopVar_f in fl) {
                            f = tempLoopVar_f;
                            if (((f.Left >= 0) 
                                        && (f.Left <= 6))) {
                                f.RoundCorners = f.Left;
                            }
                            if (((f.Top >= 0) 
                                        && (f.Top <= 5))) {
                                f.Effect = ((FieldEffect)(f.Top));
                            }
                        }
                        // The 38 prototypes are created in a fixed order, giving positions 0
                        // (Feld_Dezimal) through 37 (Feld_TimeLine); the indices in setStyle and
                        // getStyle depend on this exact order, so a new kind must be appended and
                        // mapped there.
                        this._fieldList.Add(new Feld_Dezimal());
                        this._fieldList.Add(new Feld_Schalter());
                        this._fieldList.Add(new Feld_Taster());
                        this._fieldList.Add(new Feld_BitSchalter());
                        this._fieldList.Add(new Feld_MeldeText());
                        this._fieldList.Add(new Feld_AnalogBalken());
                        this._fieldList.Add(new Feld_Zeit());
                        this._fieldList.Add(new Feld_Datum());
                        this._fieldList.Add(new Feld_ASCII());
                        this._fieldList.Add(new Feld_KreisZeiger());
                        this._fieldList.Add(new Feld_Menü());
                        this._fieldList.Add(new Feld_MenüSchalter());
                        this._fieldList.Add(new Feld_ApplikationEnde());
                        this._fieldList.Add(new Feld_Aufruf());
                        this._fieldList.Add(new Feld_RezeptSpeichern());
                        this._fieldList.Add(new Feld_RezeptLaden());
                        this._fieldList.Add(new Feld_RezeptLöschen());
                        this._fieldList.Add(new Feld_DBReport());
                        this._fieldList.Add(new Feld_TextReport());
                        this._fieldList.Add(new Feld_MeldeStatistik());
                        this._fieldList.Add(new Feld_FormFarbSchalter());
                        this._fieldList.Add(new Feld_SymbolAnimation());
                        this._fieldList.Add(new Feld_Tabelle());
                        this._fieldList.Add(new Feld_LinienDiagramm());
                        this._fieldList.Add(new Feld_LinienAnimation());
                        this._fieldList.Add(new Feld_ProFormat());
                        this._fieldList.Add(new Feld_BildFormat());
                        this._fieldList.Add(new Feld_Tastentransfer());
                        this._fieldList.Add(new Feld_Protokollblock());
                        this._fieldList.Add(new Feld_Bezeichnung());
                        this._fieldList.Add(new Feld_Media());
                        this._fieldList.Add(new Skala());
                        this._fieldList.Add(new DBReportPro());
                        this._fieldList.Add(new DBDataProvider());
                        this._fieldList.Add(new Systemfeld());
                        this._fieldList.Add(new LogView());
                        this._fieldList.Add(new Feld_Chart());
                        this._fieldList.Add(new Feld_TimeLine());
                        // Pairs prototype i with stored record i; if the file holds fewer than 38
                        // records, fl[i] throws, the exception is logged, and the later prototypes
                        // and the preview sizes stay unset.
                        int i = 0;
                        int loopTo = (this._fieldList.Count - 1);
                        for (i = 0; (i <= loopTo); i = (i + 1)) {
                            this._fieldList[i].setViewSettings(fl[i], false);
                        }
                        this.setPreviewDefaults();
                    }
                }
                GlobalFile.SetChangeFlag(changed);
            }
            catch (Exception ex) {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally {
                myBuffer = null;
                if ((myFile != null)) {
                    myFile.Close();
                    myFile.Dispose();
                    myFile = null;
                }
            }
        }
        
        /// <summary>
        /// Gives each prototype the size used for previews, then type-specific defaults. For
        /// example, a Skala gets 50 by 150, a right-hand scale position and both limit addresses
        /// set to PVADR(0, 0, 0, 16, 0); any kind not listed gets 90 by 45.
        /// </summary>
        private void setPreviewDefaults() {
            try {
                if (((this._fieldList != null) 
                            && (this._fieldList.Count > 0))) {
                    int i = 0;
                    int loopTo = (this._fieldList.Count - 1);
                    for (i = 0; (i <= loopTo); i = (i + 1)) {
                        if (this.Fieldlist[i] is Feld_KreisZeiger) {
                            this._fieldList[i].Width = 90;
                            this._fieldList[i].Height = 90;
                        }
                        else if (this.Fieldlist[i] is Feld_FormFarbSchalter) {
                        }
                        else if (this.Fieldlist[i] is Feld_Tabelle) {
                            this._fieldList[i].Width = 200;
                            this._fieldList[i].Height = 155;
                        }
                        else if (this.Fieldlist[i] is Skala) {
                            this._fieldList[i].Width = 50;
                            this._fieldList[i].Height = 150;
                        }
                        else if (this.Fieldlist[i] is DBReportPro) {
                            this._fieldList[i].Width = 300;
                            this._fieldList[i].Height = 150;
                        }
                        else if (this.Fieldlist[i] is LogView) {
                            this._fieldList[i].Width = 520;
                            this._fieldList[i].Height = 200;
                        }
                        else if (this.Fieldlist[i] is Feld_Chart) {
                            this._fieldList[i].Width = 300;
                            this._fieldList[i].Height = 300;
                        }
                        else {
                            this._fieldList[i].Width = 90;
                            this._fieldList[i].Height = 45;
                        }
                        // A second, separate chain: a type may get both a size above and extra
                        // settings here, as Skala and DBReportPro do.
                        if (this._fieldList[i] is Feld_AnalogBalken) {
                            Feld_AnalogBalken f = ((Feld_AnalogBalken)(this._fieldList[i]));
                            f.Winkel = 0;
                            f = null;
                        }
                        else if (this._fieldList[i] is Skala) {
                            Skala f = ((Skala)(this._fieldList[i]));
                            f.SkalaPosition = SkalaPosition.Right;
                            f.MinGWAdresse = new PVADR(0, 0, 0, 16, 0);
                            f.MaxGWAdresse = new PVADR(0, 0, 0, 16, 0);
                            f = null;
                        }
                        else if (this._fieldList[i] is DBReportPro) {
                            DBReportPro f = ((DBReportPro)(this._fieldList[i]));
                            f.Orientation = DiagramOrientation.Horizontal_LeftToRight;
                            f.MinGWAdresse = new PVADR(0, 0, 0, 16, 0);
                            f.MaxGWAdresse = new PVADR(0, 0, 0, 16, 0);
                            f = null;
                        }
                    }
                }
            }
            catch (Exception ex) {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
        
        /// <summary>
        /// Writes each prototype as one 316-byte record. With 38 prototypes the buffer is 38 * 316
        /// = 12008 bytes, and prototype 2 starts at byte 632. If _filename is null nothing is
        /// written; errors are logged, not thrown.
        /// </summary>
        public void save() {
            System.IO.FileStream myFile = null;
            byte[] myBuffer = null;
            try {
                if ((this._filename != null)) {
                    // After a rename the old file is deleted and _filename is rebuilt from its
                    // folder plus the new name. Because _backupName is never cleared, later saves
                    // repeat this, deleting and recreating the same path.
                    if ((this._backupName != null)) {
                        if (File.Exists(_filename)) {
                            try {
                                File.Delete(_filename);
                            }
                            catch (Exception ex) {
                                GlobalFile.WriteToErrorLog(ex.ToString());
                            }
                        }
                        _filename = Path.Combine(Path.GetDirectoryName(_filename), _name);
                    }
                    // The size expression reduces to Count * 316, so every prototype gets exactly
                    // one record slot.
                    myBuffer = new byte[((_fieldList.Count * 316) - 1) + 1];
                    int i = 0;
                    int loopTo = (_fieldList.Count - 1);
                    for (i = 0; (i <= loopTo); i = (i + 1)) {
                        // Relies on getFieldProperties returning at least 316 bytes per field;
                        // Array.Copy throws if it returns fewer.
                        Array.Copy(GlobalFile.getFieldProperties(_fieldList[i]), 0, myBuffer, (i * 316), 316);
                        // Overwrites two bytes at offset 34 of the record with the first two bytes
                        // of RoundCorners, and two bytes at offset 36 with the first two bytes of
                        // the Effect value. For prototype 2 these are bytes 666 and 668.
                        Array.Copy(System.BitConverter.GetBytes(Fieldlist[i].RoundCorners), 0, myBuffer, ((i * 316) 
                                        + 34), 2);
                        Array.Copy(System.BitConverter.GetBytes(((int)(Fieldlist[i].Effect))), 0, myBuffer, ((i * 316) 
                                        + 36), 2);
                    }
                    // FileMode.Create truncates an existing file, so the file always ends up
                    // exactly as long as the buffer.
                    myFile = new System.IO.FileStream(_filename, System.IO.FileMode.Create, System.IO.FileAccess.Write);
                    myFile.Write(myBuffer, 0, myBuffer.Length);
                }
            }
            catch (Exception ex) {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally {
                myBuffer = null;
                if ((myFile != null)) {
                    myFile.Close();
                    myFile.Dispose();
                    myFile = null;
                }
            }
        }
        
        /// <summary>
        /// Copies the view settings of f onto the prototype for its kind. The slot is chosen from
        /// f.numericValue(), for example 0 goes to slot 20 (Feld_FormFarbSchalter) and 3 to slot 0
        /// (Feld_Dezimal). Values with no case, such as 15, 18, 32 or anything above 40, copy
        /// nothing but still set Changed.
        /// </summary>
        public void setStyle(Feld f) {
            try {
                if (((this._fieldList != null) 
                            && (this._fieldList.Count > 0))) {
                    switch (f.numericValue()) {
                        case 0:
                            this._fieldList[20].setViewSettings(f, false);
                            break;
                        case 1:
                            this._fieldList[1].setViewSettings(f, false);
                            break;
                        case 2:
                            this._fieldList[3].setViewSettings(f, false);
                            break;
                        case 3:
                            this._fieldList[0].setViewSettings(f, false);
                            break;
                        case 4:
                            this._fieldList[5].setViewSettings(f, false);
                            break;
                        case 5:
                            this._fieldList[4].setViewSettings(f, false);
                            break;
                        case 6:
                            this._fieldList[10].setViewSettings(f, false);
                            break;
                        case 7:
                            this._fieldList[13].setViewSettings(f, false);
                            break;
                        case 8:
                            this._fieldList[12].setViewSettings(f, false);
                            break;
                        case 9:
                            this._fieldList[18].setViewSettings(f, false);
                            break;
                        case 10:
                            this._fieldList[14].setViewSettings(f, false);
                            break;
                        case 11:
                            this._fieldList[15].setViewSettings(f, false);
                            break;
                        case 12:
                            this._fieldList[16].setViewSettings(f, false);
                            break;
                        case 13:
                            this._fieldList[6].setViewSettings(f, false);
                            break;
                        case 14:
                            this._fieldList[7].setViewSettings(f, false);
                            break;
                        case 16:
                            this._fieldList[8].setViewSettings(f, false);
                            break;
                        case 17:
                            this._fieldList[24].setViewSettings(f, false);
                            break;
                        case 19:
                            this._fieldList[2].setViewSettings(f, false);
                            break;
                        case 20:
                            this._fieldList[25].setViewSettings(f, false);
                            break;
                        case 21:
                            this._fieldList[23].setViewSettings(f, false);
                            break;
                        case 22:
                            this._fieldList[21].setViewSettings(f, false);
                            break;
                        case 23:
                            this._fieldList[26].setViewSettings(f, false);
                            break;
                        case 24:
                            this._fieldList[27].setViewSettings(f, false);
                            break;
                        case 25:
                            this._fieldList[17].setViewSettings(f, false);
                            break;
                        case 26:
                            this._fieldList[28].setViewSettings(f, false);
                            break;
                        case 27:
                            this._fieldList[9].setViewSettings(f, false);
                            break;
                        case 28:
                            this._fieldList[19].setViewSettings(f, false);
                            break;
                        case 29:
                            this._fieldList[22].setViewSettings(f, false);
                            break;
                        case 30:
                            this._fieldList[29].setViewSettings(f, false);
                            break;
                        case 31:
                            this._fieldList[11].setViewSettings(f, false);
                            break;
                        case 33:
                            this._fieldList[30].setViewSettings(f, false);
                            break;
                        case 34:
                            this._fieldList[32].setViewSettings(f, false);
                            break;
                        case 35:
                            this._fieldList[31].setViewSettings(f, false);
                            break;
                        case 36:
                            this._fieldList[33].setViewSettings(f, false);
                            break;
                        case 37:
                            this._fieldList[34].setViewSettings(f, false);
                            break;
                        case 38:
                            this._fieldList[35].setViewSettings(f, false);
                            break;
                        case 39:
                            this._fieldList[36].setViewSettings(f, false);
                            break;
                        case 40:
                            this._fieldList[37].setViewSettings(f, false);
                            break;
                    }
                    this._changed = true;
                }
            }
            catch (Exception ex) {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
        
        /// <summary>
        /// Returns the prototype for typ from the same slots setStyle writes to, for example
        /// Feldtypen.Dezimal gives slot 0. It returns null when the list is null or empty, when typ
        /// has no case, or when the index throws, for instance after a partial load.
        /// </summary>
        public Feld getStyle(Feldtypen typ) {
            try {
                if (((this._fieldList != null) 
                            && (this._fieldList.Count > 0))) {
                    switch (typ) {
                        case Feldtypen.FormFarbSchalter:
                            return this._fieldList[20];
                        case Feldtypen.Schalter:
                            return this._fieldList[1];
                        case Feldtypen.BitSchalter:
                            return this._fieldList[3];
                        case Feldtypen.Dezimal:
                            return this._fieldList[0];
                        case Feldtypen.Analog_Balken:
                            return this._fieldList[5];
                        case Feldtypen.MeldeText:
                            return this._fieldList[4];
                        case Feldtypen.Menü:
                            return this._fieldList[10];
                        case Feldtypen.Aufruf:
                            return this._fieldList[13];
                        case Feldtypen.Applikation_Ende:
                            return this._fieldList[12];
                        case Feldtypen.TextReport:
                            return this._fieldList[18];
                        case Feldtypen.Rezept_Speichern:
                            return this._fieldList[14];
                        case Feldtypen.Rezept_Laden:
                            return this._fieldList[15];
                        case Feldtypen.Rezept_Löschen:
                            return this._fieldList[16];
                        case Feldtypen.Zeit:
                            return this._fieldList[6];
                        case Feldtypen.Datum:
                            return this._fieldList[7];
                        case Feldtypen.Ascii:
                            return this._fieldList[8];
                        case Feldtypen.Linien_Animation:
                            return this._fieldList[24];
                        case Feldtypen.Taster:
                            return this._fieldList[2];
                        case Feldtypen.ProFormat:
                            return this._fieldList[25];
                        case Feldtypen.Linien_Diagramm:
                            return this._fieldList[23];
                        case Feldtypen.Symbol_animation:
                            return this._fieldList[21];
                        case Feldtypen.BildFormat:
                            return this._fieldList[26];
                        case Feldtypen.Tastentransfer:
                            return this._fieldList[27];
                        case Feldtypen.DBReport:
                            return this._fieldList[17];
                        case Feldtypen.ProtokollBlock:
                            return this._fieldList[28];
                        case Feldtypen.KreisZeiger:
                            return this._fieldList[9];
                        case Feldtypen.Meldestatistik:
                            return this._fieldList[19];
                        case Feldtypen.Tabelle:
                            return this._fieldList[22];
                        case Feldtypen.Bezeichnung:
                            return this._fieldList[29];
                        case Feldtypen.MenüSchalter:
                            return this._fieldList[11];
                        case Feldtypen.MediaFeld:
                            return this._fieldList[30];
                        case Feldtypen.DBReportPro:
                            return this._fieldList[32];
                        case Feldtypen.Skala:
                            return this._fieldList[31];
                        case Feldtypen.DBDataProvider:
                            return this._fieldList[33];
                        case Feldtypen.Systemfeld:
                            return this._fieldList[34];
                        case Feldtypen.LogView:
                            return this._fieldList[35];
                        case Feldtypen.Chart:
                            return this._fieldList[36];
                        case Feldtypen.TimeLine:
                            return this._fieldList[37];
                    }
                }
            }
            catch (Exception ex) {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            return null;
        }
        
        /// <summary>
        /// Copies the style file as it is on disk, so changes not yet saved are not included. A
        /// null or empty target is ignored, and a failed copy, such as an existing target with
        /// overwrite false, is only logged.
        /// </summary>
        public void copyTo(string filename, bool overwrite) {
            try {
                if (((filename != null) 
                            && !(filename == string.Empty))) {
                    File.Copy(this._filename, filename, overwrite);
                }
            }
            catch (Exception ex) {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
        
        /// <summary>
        /// Returns the current name, which reflects any rename even before save.
        /// </summary>
        public override string ToString() {
            return this._name;
        }
    }
}
