using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace ValvoTra
{
    internal static partial class GlobalFile
    {
        /// <summary>
        /// Start des Editors (vom Timer des Startfensters): Ebenen, zuletzt geöffnete Projekte und
        /// Feldvorlagen laden, die Andockfenster anlegen und das Hauptfenster zeigen, bis es geschlossen wird.
        /// </summary>
        public static void Main()
        {
            Directory.CreateDirectory(SysPath);
            LoadEditorLanguage();
            // die Kanaltreiber mit ihren Namen (Channel), angeboten in der Reihenfolge ihrer Nummern; eine Einstellungsdatei kennt der Editor zu keinem
            for (int i = 0; i < ChannelNames.Length; i++)
            {
                string name = Channel.DRANETRANumberToName(i);
                ChannelNames[i] = new ChannelName { Name = name == "-" ? string.Empty : name, KanalNR = i, SortNR = i, IniFileName = string.Empty };
            }
            for (int i = 0; i < Layers.Length; i++)
                Layers[i] = new Layer(i);
            Layer.LoadFromXML();
            recentProjects.loadFromXML();
            Load_FB_Types();
            frmMain0 = new frmMain();
            loadFieldDefaults();
            frmPictureListe0 = new frmPictureListe();
            frmProperties0 = new frmProperties();
            frmFeldExplorer0 = new frmFeldExplorer();
            frmToolbox0 = new frmToolBox();
            frm_ProjectTreeview0 = new frm_ProjectTreeview();
            StartUp = true;
            frmMain0.ShowDialog();
        }

        /// <summary>
        /// Sprache des Editors aus VSettings.xml (EditorSettings/Sprache, wie frmEditorSettings sie
        /// speichert; ohne Eintrag Deutsch) und ihre Texte aus Sprachen.txt neben dem Programm.
        /// </summary>
        public static void LoadEditorLanguage()
        {
            string datei = Path.Combine(SysPath, "VSettings.xml");
            int sprache = 0;
            if (File.Exists(datei))
            {
                System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                doc.Load(datei);
                System.Xml.XmlNode n = doc["ValvoTra_Settings"]?["EditorSettings"]?["Sprache"];
                if (n != null) int.TryParse(n.InnerText, out sprache);
            }
            Language.Sprache = (Lang)sprache;
            Language.ReLoad_Sprache(Path.Combine(AppPath, "Sprachen.txt"));
        }

        /// <summary>
        /// Feldvorlagen (Felder.default im Systemordner, eine Feldvorlage wie Felder/Stile sie
        /// speichern): je Feldtyp an seinem Platz der Vorlagenliste (CALLAROFieldStyle).
        /// </summary>
        public static void loadFieldDefaults()
        {
            fieldDefaults = new List<Feld>(new Feld[100]);
            string datei = Path.Combine(SysPath, "Felder.default");
            List<Feld> vorlagen = File.Exists(datei) ? new CALLAROFieldStyle(datei).Fieldlist : null;
            fieldDefaults = vorlagen ?? new List<Feld>(new Feld[100]);
        }

        // Kanalpasswörter: jedes Zeichen mit 129 verknüpft, wie die Treiber sie lesen (zweimal angewandt gibt den Text zurück).
        public static string XOREncryptDecrypt(string s)
        {
            StringBuilder r = new StringBuilder(s.Length);
            foreach (char c in s)
                r.Append((char)(c ^ 129));
            return r.ToString();
        }
    }
}
