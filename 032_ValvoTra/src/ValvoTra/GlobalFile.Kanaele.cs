using System;
using System.Collections;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    /// <summary>
    /// Sprünge eines Bildes für die Bildnavigation: Schlüssel sind 0-basierte Bildnummern.
    /// </summary>
    public struct Bild_Navigation
    {
        public int BildNR;
        public bool Protokollbild;
        public bool KeinSprung;
        public bool BildNR_Zurück;
        public SortedList AbsolutSprung;
        public SortedList BildInBildSprung;
    }

    internal static partial class GlobalFile
    {
        /// <summary>
        /// Liest aus den Bildaufrufen der Menüfelder des Bildes, wohin es springt: "-1" zurück,
        /// "bibN" Bild-in-Bild N, eine Zahl N absolut zu Bild N (0-basiert).
        /// </summary>
        public static void Check_BildNavigation(ref Bild_Navigation b)
        {
            b.AbsolutSprung = new SortedList();
            b.BildInBildSprung = new SortedList();
            b.BildNR_Zurück = false;
            b.Protokollbild = is_picture_protocollpicture(b.BildNR);
            foreach (Feld f in glbProject.fieldProperties)
            {
                if (f.BildNr != b.BildNR) continue;
                string ziel = f is Feld_Menü ? ((Feld_Menü)f).Bildaufruf : f is Feld_MenüSchalter ? ((Feld_MenüSchalter)f).Bildaufruf : null;
                if (string.IsNullOrEmpty(ziel)) continue;
                ziel = ziel.Trim();
                if (ziel == "-1")
                    b.BildNR_Zurück = true;
                else if (ziel.ToLower().StartsWith("bib"))
                    b.BildInBildSprung[(int)Conversion.Val(ziel.Substring(3))] = null;
                else if (int.TryParse(ziel, out int nr) && nr >= 0)
                    b.AbsolutSprung[nr] = null;
            }
            b.KeinSprung = b.AbsolutSprung.Count == 0 && b.BildInBildSprung.Count == 0 && !b.BildNR_Zurück;
        }

        // Höchstzahl der Werte je Auftrag nach Kanaltyp, wie Cvkm.GetMaxAnzahl der Laufzeit.
        public static int GetMaxAnzahl(int Anzahl, int Kopplung, int Datenbereich = 0)
        {
            int ret;
            switch (KanalTyp(Kopplung))
            {
                case 82: ret = 26; break;
                case 80: ret = 2; break;
                case 41:
                case 57: ret = Datenbereich == 20 || Datenbereich == 21 ? 128 * 2 : 61 * 2; break;
                case 65: ret = 55 * 2; break;
                case 13: ret = Datenbereich >= 10001 && Datenbereich <= 10003 ? 128 : 32; break;
                case 8:
                case 998:
                case 110: ret = 32768; break;
                default: ret = 256; break;
            }
            return Anzahl > ret ? ret : Anzahl;
        }

        // Treibernummer des Kanals, an den eine Variable gekoppelt ist (Kopplung 1 = erster Kanal).
        private static int KanalTyp(int Kopplung)
        {
            if (Kopplung < 1 || Kopplung > glbProject.Kanal.GetLength(0)) return 0;
            return glbProject.Kanal[Kopplung - 1, 0];
        }

        // Schrittweite des Offsets je Wert; die Kanäle zählen in ganzen Registern.
        public static float GetOffsetStep(int Kopplung, int Datenbereich)
        {
            return 1f;
        }

        // Datenbereiche ("Name#Angabe") des Kanaltyps, aus der INI-Datei seines Treibers.
        public static ArrayList GetDatenbereichListe(PV_Struct pv)
        {
            ArrayList l = new ArrayList();
            int typ = KanalTyp(pv.Kopplung);
            if (typ <= 0 || typ >= ChannelNames.Length || string.IsNullOrEmpty(ChannelNames[typ].IniFileName)) return l;
            string ini = Path.Combine(SysPath, ChannelNames[typ].IniFileName);
            if (!File.Exists(ini)) return l;
            bool drin = false;
            foreach (string zeile in File.ReadAllLines(ini, Encoding.Default))
            {
                string z = zeile.Trim();
                if (z.StartsWith("["))
                    drin = string.Compare(z, "[Datenbereich]", true) == 0;
                else if (drin && z.Contains("#"))
                    l.Add(z);
            }
            return l;
        }

        /// <summary>Ist der Kanaltyp in dieser Laufzeit-Edition verfügbar? Bit n der Maske steht für Edition n; 0 heißt alle.</summary>
        public static bool checkCALROZOVersion(int maske)
        {
            return checkCALROZOVersion(maske, glbProject.CALROZOVersion);
        }

        public static bool checkCALROZOVersion(int maske, CALROZO_Version version)
        {
            return maske == 0 || (maske & (1 << (int)version)) != 0;
        }

        // Die Browser, die Variablen in die VDF und die Texte ziehen lassen.
        public static void Show_S7_Projekt_ITEM_Browser()
        {
            new Frm_S7_TextImport().Show();
        }

        public static void Show_CODESYS_Projekt_ITEM_Browser()
        {
            new Frm_CodeSys_TextImport().Show();
        }

        // Die Online-Browser lesen Server und Port ihres Kanals (KanalNr, ab 1): der erste Kanal mit
        // ihrem Treiber (12 OPC-Client, 15 Beckhoff TwinCAT).
        public static void Show_OPC_ITEM_Browser()
        {
            int kanal = ErsterKanal(12);
            if (kanal > 0) new frmOPC_ITEM_LIST { KanalNr = kanal }.Show();
        }

        public static void Show_Beckhoff_Online_ITEMS()
        {
            int kanal = ErsterKanal(15);
            if (kanal > 0) new frmBeckHoff_TwinCat_ITEM_LIST { KanalNr = kanal }.Show();
        }

        private static int ErsterKanal(int treiber)
        {
            for (int i = 0; i < GetChannelCount(); i++)
                if (glbProject.Kanal[i, 0] == treiber) return i + 1;
            Interaction.MsgBox(Language.GetString("*frmChannels") + ": " + Channel.DRANETRANumberToName(treiber) + " ?", MsgBoxStyle.Exclamation);
            return 0;
        }

        public static void Show_KNX_Projekt_Import()
        {
            new frm_textimport_knx().Show();
        }

        public static void Show_SNMP_Projekt_Import()
        {
            new frm_SNMP_Browser().Show();
        }

        public static void Show_RDLC_Projekt_Import()
        {
            new frm_Report_Browser().Show();
        }

        public static void Show_BACNET_Projekt_Import()
        {
            new frmBACnet_ITEM_LIST().Show();
        }

        // Browser, die als eigenes Programm neben dem Editor liegen.
        public static void Show_OPC_UA_ITEM_Browser()
        {
            StarteBrowser("OpcUaServerBrowser.exe");
        }

        public static void Show_Zumtobel_Rest_Projekt_Import()
        {
            StarteBrowser("ZumtobelRestBrowser.exe");
        }

        private static void StarteBrowser(string exe)
        {
            string pfad = Path.Combine(AppPath, exe);
            if (File.Exists(pfad))
                Process.Start(pfad);
            else
                Interaction.MsgBox(Language.GetString("*FileNotFound") + " " + pfad, MsgBoxStyle.Exclamation);
        }
    }
}
