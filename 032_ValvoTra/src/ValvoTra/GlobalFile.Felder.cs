/*
 * Converts a picture's fields to and from flat byte records. getFieldProperties writes one Feld,
 * through its cOldFeldDaten form, as a fixed-layout record. setFieldProperties steps through a
 * buffer record by record, reads each one back in the same order and turns it into a typed Feld
 * with NeuesFeld. The records carry no tags or lengths, so the write and read sequences must match
 * field for field: a changed width or order on one side breaks every later field. Extended
 * 128-byte blocks are looked up by the same record index.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace ValvoTra
{
    /// <summary>
    /// Felddateien der Bilder: je Feld ein Satz von 316 Byte (FeldB), in der Reihenfolge, in der die
    /// Laufzeit ihn liest (frmRuntime FeldDateiZuordnen), und 128 Byte erweiterte Eigenschaften (FeldE/FeldF).
    /// </summary>
    internal static partial class GlobalFile
    {
        /// <summary>
        /// These are the stride of the main records and of the extended blocks. setFieldProperties
        /// uses both for its loop bound and its offsets.
        /// </summary>
        public const int FeldSatzLänge = 316;
        public const int FeldErweitertLänge = 128;

        public static byte[] getFieldProperties(Feld f)
        {
            // Serialization goes through the legacy data object, so only values that
            // toOldFeldDaten carries end up in the record.
            cOldFeldDaten d = f.toOldFeldDaten();
            // The capacity is only a starting size. ToArray returns exactly the bytes written.
            using (MemoryStream ms = new MemoryStream(FeldSatzLänge))
            using (BinaryWriter w = new BinaryWriter(ms))
            {
                // Counting the reader's widths gives 316 bytes:
                // 2+32+2+8+3+2+30+1+3+2+3+2+4+3+2+3+2+1+4+30+30+64+60+3+6+16.
                w.Write((short)d.FeldNum);
                Text(w, d.FeldNam, 30);
                w.Write((short)d.FeldTyp);
                w.Write((short)d.Position1);
                w.Write((short)d.Position2);
                w.Write((short)d.Position3);
                w.Write((short)d.Position4);
                // Adresse1 to Adresse3 are read back with ReadByte, and Adresse4 with ReadInt16.
                w.Write(d.Adresse1);
                w.Write(d.Adresse2);
                w.Write(d.Adresse3);
                w.Write((short)d.Adresse4);
                Text(w, d.Formel, 30);
                w.Write(d.Nachkomma);
                w.Write(d.MinAdr1);
                w.Write(d.MinAdr2);
                w.Write(d.MinAdr3);
                w.Write((short)d.MinAdr4);
                w.Write(d.MaxAdr1);
                w.Write(d.MaxAdr2);
                w.Write(d.MaxAdr3);
                w.Write((short)d.MaxAdr4);
                w.Write(d.EinFeld);
                w.Write(d.PassWort);
                w.Write(d.Winkel);
                w.Write(d.D3Darst);
                w.Write(d.MinGrenz1);
                w.Write(d.MinGrenz2);
                w.Write(d.MinGrenz3);
                w.Write((short)d.MinGrenz4);
                w.Write(d.MaxGrenz1);
                w.Write(d.MaxGrenz2);
                w.Write(d.MaxGrenz3);
                w.Write((short)d.MaxGrenz4);
                w.Write(d.FüNull);
                // The cast gives Offset a 4-byte write, which matches ReadInt32 on load.
                w.Write((int)d.Offset);
                Text(w, d.Aufruf, 30);
                Text(w, d.HotKey, 30);
                // These are the 16 indexed int values of the data object, written as 64 bytes in
                // index order.
                for (int i = 0; i < 16; i++) w.Write((int)d[i]);
                for (int i = 0; i < 3; i++) Text(w, d.get_Schrift(i), 20);
                for (int i = 0; i < 3; i++) w.Write(d.get_TextHöhe(i));
                for (int i = 0; i < 6; i++) w.Write(d.get_TextPara(i));
                for (int i = 0; i < 8; i++) w.Write((short)d.get_TextVote(i));
                // Flush pushes any buffered bytes into the MemoryStream before ToArray copies it.
                w.Flush();
                return ms.ToArray();
            }
        }

        // Text fester Länge, mit Leerzeichen aufgefüllt, in der Codepage des Systems.
        private static void Text(BinaryWriter w, string s, int länge)
        {
            // A null string becomes empty, so it is written as spaces only. Padding guarantees at
            // least länge bytes, and anything beyond länge is cut off. For example, "Motor" with
            // länge 30 gives 5 letters and 25 spaces.
            byte[] b = Encoding.Default.GetBytes((s ?? string.Empty).PadRight(länge));
            w.Write(b, 0, länge);
        }

        private static string Text(BinaryReader r, int länge)
        {
            // Trailing pad spaces are kept, so a name written as "Motor" reads back as "Motor"
            // followed by 25 spaces. Reading and writing must use the same Encoding.Default.
            return Encoding.Default.GetString(r.ReadBytes(länge));
        }

        /// <summary>
        /// Baut die Felder aus den Felddaten (b), den erweiterten Eigenschaften (e, darf fehlen) und
        /// den Schriften weiterer Sprachen (g, hier nicht gelesen) eines Bildes; bildNr wird jedem
        /// Feld zugewiesen (negativ für Container, 0 für Makros, -1 für Vorlagen).
        /// </summary>
        public static List<Feld> setFieldProperties(byte[] b, byte[] e, byte[] g, int bildNr)
        {
            List<Feld> liste = new List<Feld>();
            // A null buffer gives an empty list. An empty array also gives one, because the loop
            // condition fails at once.
            if (b == null) return liste;
            using (BinaryReader r = new BinaryReader(new MemoryStream(b)))
            {
                // Only whole records are read. A 700-byte buffer yields n=0 (316 ≤ 700) and n=1
                // (632 ≤ 700), then stops at 948, and the trailing 68 bytes are ignored.
                for (int n = 0; (n + 1) * FeldSatzLänge <= b.Length; n++)
                {
                    cOldFeldDaten d = new cOldFeldDaten();
                    d.FeldNum = r.ReadInt16();
                    d.FeldNam = Text(r, 30);
                    d.FeldTyp = r.ReadInt16();
                    d.Position1 = r.ReadInt16();
                    d.Position2 = r.ReadInt16();
                    d.Position3 = r.ReadInt16();
                    d.Position4 = r.ReadInt16();
                    d.Adresse1 = r.ReadByte();
                    d.Adresse2 = r.ReadByte();
                    d.Adresse3 = r.ReadByte();
                    d.Adresse4 = r.ReadInt16();
                    d.Formel = Text(r, 30);
                    d.Nachkomma = r.ReadByte();
                    d.MinAdr1 = r.ReadByte();
                    d.MinAdr2 = r.ReadByte();
                    d.MinAdr3 = r.ReadByte();
                    d.MinAdr4 = r.ReadInt16();
                    d.MaxAdr1 = r.ReadByte();
                    d.MaxAdr2 = r.ReadByte();
                    d.MaxAdr3 = r.ReadByte();
                    d.MaxAdr4 = r.ReadInt16();
                    d.EinFeld = r.ReadByte();
                    d.PassWort = r.ReadByte();
                    d.Winkel = r.ReadByte();
                    d.D3Darst = r.ReadByte();
                    d.MinGrenz1 = r.ReadByte();
                    d.MinGrenz2 = r.ReadByte();
                    d.MinGrenz3 = r.ReadByte();
                    d.MinGrenz4 = r.ReadInt16();
                    d.MaxGrenz1 = r.ReadByte();
                    d.MaxGrenz2 = r.ReadByte();
                    d.MaxGrenz3 = r.ReadByte();
                    d.MaxGrenz4 = r.ReadInt16();
                    d.FüNull = r.ReadByte();
                    d.Offset = r.ReadInt32();
                    d.Aufruf = Text(r, 30);
                    d.HotKey = Text(r, 30);
                    for (int i = 0; i < 16; i++) d[i] = r.ReadInt32();
                    for (int i = 0; i < 3; i++) d.set_Schrift(i, Text(r, 20));
                    for (int i = 0; i < 3; i++) d.set_TextHöhe(i, r.ReadByte());
                    for (int i = 0; i < 6; i++) d.set_TextPara(i, r.ReadByte());
                    for (int i = 0; i < 8; i++) d.set_TextVote(i, r.ReadInt16());
                    d.BildNr = bildNr;
                    // If NeuesFeld returns null for an unknown type, the record's bytes are still
                    // consumed, so the reader stays aligned on the next record.
                    Feld f = NeuesFeld(d);
                    // A skipped record still advances n, so extended blocks stay indexed by record
                    // position, not by list position.
                    if (f == null) continue;
                    // The extended block is applied only if e fully covers it. For n=2, e needs at
                    // least 384 bytes, and reading starts at offset 256.
                    if (e != null && e.Length >= (n + 1) * FeldErweitertLänge)
                        f.SetExtendedFieldProperties(ref e, n * FeldErweitertLänge);
                    // bildNr is assigned after the extended properties, so it is the value the
                    // Feld ends up with.
                    f.BildNr = bildNr;
                    liste.Add(f);
                }
            }
            return liste;
        }

        // Das Feld zum Typ der Felddaten (Typnummern wie Feld.numericValue).
        private static Feld NeuesFeld(cOldFeldDaten d)
        {
            // The stored short is cast to Feldtypen, and each named type gets its own Feld
            // subclass.
            switch ((Feldtypen)d.FeldTyp)
            {
                case Feldtypen.FormFarbSchalter: return new Feld_FormFarbSchalter(d);
                case Feldtypen.Schalter: return new Feld_Schalter(d);
                case Feldtypen.BitSchalter: return new Feld_BitSchalter(d);
                case Feldtypen.Dezimal: return new Feld_Dezimal(d);
                case Feldtypen.Analog_Balken: return new Feld_AnalogBalken(d);
                case Feldtypen.MeldeText: return new Feld_MeldeText(d);
                case Feldtypen.Menü: return new Feld_Menü(d);
                case Feldtypen.Aufruf: return new Feld_Aufruf(d);
                case Feldtypen.Applikation_Ende: return new Feld_ApplikationEnde(d);
                case Feldtypen.TextReport: return new Feld_TextReport(d);
                case Feldtypen.Rezept_Speichern: return new Feld_RezeptSpeichern(d);
                case Feldtypen.Rezept_Laden: return new Feld_RezeptLaden(d);
                case Feldtypen.Rezept_Löschen: return new Feld_RezeptLöschen(d);
                case Feldtypen.Zeit: return new Feld_Zeit(d);
                case Feldtypen.Datum: return new Feld_Datum(d);
                case Feldtypen.Ascii: return new Feld_ASCII(d);
                case Feldtypen.Linien_Animation: return new Feld_LinienAnimation(d);
                case Feldtypen.Taster: return new Feld_Taster(ref d);
                case Feldtypen.ProFormat: return new Feld_ProFormat(d);
                case Feldtypen.Linien_Diagramm: return new Feld_LinienDiagramm(d);
                case Feldtypen.Symbol_animation: return new Feld_SymbolAnimation(d);
                case Feldtypen.BildFormat: return new Feld_BildFormat(d);
                case Feldtypen.Tastentransfer: return new Feld_Tastentransfer(d);
                case Feldtypen.DBReport: return new Feld_DBReport(d);
                case Feldtypen.ProtokollBlock: return new Feld_Protokollblock(d);
                case Feldtypen.KreisZeiger: return new Feld_KreisZeiger(d);
                case Feldtypen.Meldestatistik: return new Feld_MeldeStatistik(d);
                case Feldtypen.Tabelle: return new Feld_Tabelle(d);
                case Feldtypen.Bezeichnung: return new Feld_Bezeichnung(d);
                case Feldtypen.MenüSchalter: return new Feld_MenüSchalter(d);
                case Feldtypen.MediaFeld: return new Feld_Media(d);
                case Feldtypen.DBReportPro: return new DBReportPro(d);
                case Feldtypen.Skala: return new Skala(d);
                case Feldtypen.DBDataProvider: return new DBDataProvider(d);
                case Feldtypen.Systemfeld: return new Systemfeld(d);
                case Feldtypen.LogView: return new LogView(d);
                case Feldtypen.Chart: return new Feld_Chart(d);
                case Feldtypen.TimeLine: return new Feld_TimeLine(d);
                default:
                    // Type 99 is not matched by any case above. Its number is built from two
                    // bytes: with Winkel 4 and EinFeld 1 the container number is 4 + 256 × 1 =
                    // 260.
                    if (d.FeldTyp == 99)
                    {
                        // Container: die Nummer steht in Winkel (niederwertig) und EinFeld.
                        Container c = new Container(d.Winkel + 256 * d.EinFeld);
                        c.FeldNummer = d.FeldNum;
                        // Only Position1 and Position2 are used here, as the top-left point.
                        // Position3 and Position4 are not read for containers.
                        c.Location = new System.Drawing.Point(d.Position1, d.Position2);
                        return c;
                    }
                    // Any other type is logged and returns null, so the caller leaves that record
                    // out of the list.
                    WriteToErrorLog("setFieldProperties: unknown field type " + d.FeldTyp);
                    return null;
            }
        }
    }
}
