/*
 * Works out, as a print job starts, how many pages the project printout will have and the page
 * number on which each selected chapter begins, based on the form's check boxes and range fields.
 * Chapter indices are walked in ascending order, so each chapter's start page is one past the
 * pages claimed by every earlier selected chapter. For several chapters the same pass fills
 * form-level lists and counters (sorted text keys, VDF entries, name list, picture and channel
 * counts) that other members of the form read later. EndPrint resets the two print step counters
 * once the job ends.
 */
using System;
using System.Drawing.Design;
using System.Drawing.Printing;
using System.IO;
using System.Resources;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmPrint : System.Windows.Forms.Form
    {
        /// <summary>
        /// Runs once per print job, before any page is printed. It sets MaximalSeiten to the total
        /// page count and fills StartseiteKapitel with 1-based start pages, one slot per chapter
        /// index. Most multi-page chapters use the same rounding-up division: items divided by
        /// items per page, plus one page when there is a remainder.
        /// </summary>
        private void Document_BeginPrint(object sender, PrintEventArgs e)
        {
            // Any exception in the counting is caught below and reported, and the handler then
            // returns normally. The totals computed up to that point stay as they are.
            try
            {
                // Both counters start at zero on every job, so a reprint from the same form does
                // not add to totals left by an earlier run.
                this.CurrentPage = 0;
                this.MaximalSeiten = 0;
                // Chapter index. It chooses the case below and is also the slot in
                // StartseiteKapitel, so the case numbers and the array slots must stay in step.
                int kapitel = 0;
                do
                {
                    // Each slot is cleared first, so a value of 0 means the chapter is not
                    // printed, even for indices that have no case below.
                    this.StartseiteKapitel[kapitel] = 0;
                    switch (kapitel)
                    {
                        case 0:
                            // Seite Inhaltsverzeichnis
                            if (this.chkInhaltsverzeichnis.Checked == true)
                            {
                                // The table of contents takes exactly one page. If it is selected
                                // it always starts on page 1, because it is the first chapter
                                // counted.
                                this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                this.MaximalSeiten++;
                            }
                            break;
                        case 1:
                            // Seite Eigenschaften
                            if (this.chkEigenschaften.Checked == true)
                            {
                                this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                // The properties chapter always takes two pages. For example, with
                                // the table of contents selected it runs from page 2 to page 3,
                                // and the next chapter starts on page 4.
                                this.MaximalSeiten += 2;
                            }
                            break;
                        case 2:
                            // Seite Bildverzeichnis
                            if (this.chkBildverzeichnis.Checked == true)
                            {
                                this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                // This count is stored in a field and is reset on every job.
                                this.AnzBilder = 0;
                                int bildNr = 0;
                                do
                                {
                                    // The project path is normalised to end in a backslash so the
                                    // file name can be appended directly. Names are built as Bild_
                                    // plus the number formatted with at least three digits, e.g. 7
                                    // gives Bild_007 and 1234 gives Bild_1234.
                                    string pfad = GlobalFile.glbProject.Path;
                                    if (!pfad.EndsWith("\\"))
                                    {
                                        pfad += "\\";
                                    }
                                    // A number counts once when either the .bmp or the .png file
                                    // exists, and also counts once when both exist. All numbers
                                    // from 0 to 9998 are probed, whatever range the form shows.
                                    if (File.Exists(pfad + "Bild_" + Strings.Format(bildNr, "000") + ".bmp") | File.Exists(pfad + "Bild_" + Strings.Format(bildNr, "000") + ".png"))
                                    {
                                        this.AnzBilder++;
                                    }
                                    bildNr++;
                                } while (bildNr <= 9998);
                                // This chapter fits 50 pictures per page, rounded up. For example,
                                // 120 pictures give 2 full pages plus 1 for the remaining 20, so 3
                                // pages. 100 pictures give exactly 2 pages, and 0 pictures give no
                                // pages, although the start page is still set.
                                if (this.AnzBilder % 50 == 0)
                                {
                                    this.MaximalSeiten += this.AnzBilder / 50;
                                }
                                else
                                {
                                    this.MaximalSeiten += this.AnzBilder / 50 + 1;
                                }
                            }
                            break;
                        case 3:
                            // Seite Bilder
                            if (this.chkBild.Checked == true)
                            {
                                this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                // AnzahlBilderAusdrucken2 is zeroed on every run of this chapter.
                                // The other two picture counters are set only when the From value
                                // is not greater than the To value.
                                this.AnzahlBilderAusdrucken2 = 0;
                                int bildVon = Convert.ToInt32(this.nudBildVon.Value);
                                int bildBis = Convert.ToInt32(this.nudBildBis.Value);
                                // When From is greater than To, the chapter adds no pages but
                                // keeps its start page.
                                if (bildVon <= bildBis)
                                {
                                    this.AnzahlBilderAusdrucken = 0;
                                    int ersterIndex = bildVon;
                                    int letzterIndex = bildBis;
                                    int i = ersterIndex;
                                    while (i <= letzterIndex)
                                    {
                                        string pfad = GlobalFile.glbProject.Path;
                                        if (!pfad.EndsWith("\\"))
                                        {
                                            pfad += "\\";
                                        }
                                        // Each picture that exists in the chosen range gets a page
                                        // of its own. For example, with a range of 3 to 6 where
                                        // only 4 and 6 exist, the chapter adds 2 pages and
                                        // AnzahlBilderAusdrucken becomes 2.
                                        if (File.Exists(pfad + "Bild_" + Strings.Format(i, "000") + ".bmp") | File.Exists(pfad + "Bild_" + Strings.Format(i, "000") + ".png"))
                                        {
                                            this.MaximalSeiten++;
                                            this.AnzahlBilderAusdrucken++;
                                        }
                                        i++;
                                    }
                                    // The first number of the range is kept for use beyond this
                                    // method.
                                    this.AnzahlBilderAusdrucken3 = bildVon;
                                }
                            }
                            break;
                        case 4:
                            // Seite Feldeigenschaften
                            if (this.chkFeldEigenschaften.Checked == true)
                            {
                                this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                int anzahlFelder = 0;
                                int feldVon = Convert.ToInt32(this.nudFeldVon.Value);
                                int feldBis = Convert.ToInt32(this.nudFeldBis.Value);
                                // The sort reorders the project's shared fieldProperties list in
                                // place, so the new order also affects every other user of that
                                // list.
                                GlobalFile.glbProject.fieldProperties.Sort(new cFieldPropertiesComparer());
                                int ersterIndex = 0;
                                int letzterIndex = GlobalFile.glbProject.fieldProperties.Count - 1;
                                for (int j = ersterIndex; j <= letzterIndex; j++)
                                {
                                    Feld feld = GlobalFile.glbProject.fieldProperties[j];
                                    // Fields are selected by their picture number, with both range
                                    // ends included. The non-short-circuit & evaluates both
                                    // comparisons.
                                    if (feld.BildNr >= feldVon & feld.BildNr <= feldBis)
                                    {
                                        anzahlFelder++;
                                    }
                                }

                                // With chkPV ticked, MaxAnzahlFelderSeite fields go on a page.
                                // Otherwise two fields go on a page, e.g. 5 fields give 2 pages
                                // plus 1, so 3 pages.
                                if (this.chkPV.Checked == true)
                                {
                                    if (anzahlFelder % this.MaxAnzahlFelderSeite == 0)
                                    {
                                        this.MaximalSeiten += anzahlFelder / this.MaxAnzahlFelderSeite;
                                    }
                                    else
                                    {
                                        this.MaximalSeiten += anzahlFelder / this.MaxAnzahlFelderSeite + 1;
                                    }
                                }
                                else if (anzahlFelder % 2 == 0)
                                {
                                    this.MaximalSeiten += anzahlFelder / 2;
                                }
                                else
                                {
                                    this.MaximalSeiten += anzahlFelder / 2 + 1;
                                }
                            }
                            break;
                        case 5:
                            // Seite Feldtexte
                            if (this.chkFeldTexte.Checked == true)
                            {
                                this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                // The key list is rebuilt from scratch each run, which avoids
                                // duplicate keys from an earlier job. It is then sorted with
                                // TextKeyComparer, so the printed order follows that comparer and
                                // not the dictionary's enumeration order.
                                this.tmpKeyListFeldtexte.Clear();
                                foreach (TextKey key in GlobalFile.glbProject.FieldTextList.Keys)
                                {
                                    TextKey item = key;
                                    this.tmpKeyListFeldtexte.Add(item);
                                }
                                this.tmpKeyListFeldtexte.Sort(new TextKeyComparer());
                                this.AnzahlFeldtexte = this.tmpKeyListFeldtexte.Count;
                                // The limit of 52 texts per page is written into the field here,
                                // before it is used as the divisor. For example, 53 field texts
                                // give 2 pages.
                                this.MaxAnzahlFeldtexteSeite = 52;
                                if (this.AnzahlFeldtexte % this.MaxAnzahlFeldtexteSeite == 0)
                                {
                                    this.MaximalSeiten += this.AnzahlFeldtexte / this.MaxAnzahlFeldtexteSeite;
                                }
                                else
                                {
                                    this.MaximalSeiten += this.AnzahlFeldtexte / this.MaxAnzahlFeldtexteSeite + 1;
                                }
                            }
                            break;
                        case 6:
                            // Seite Kanalbelegung
                            if (this.chkKanäle.Checked == true)
                            {
                                this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                this.AnzahlKanäle = 0;
                                // Channels 1 to 7 count when their first value is greater than
                                // zero. Index 0 is not checked.
                                int i = 1;
                                do
                                {
                                    if (GlobalFile.glbProject.Kanal[i, 0] > 0)
                                    {
                                        this.AnzahlKanäle++;
                                    }
                                    i++;
                                } while (i <= 7);
                                // Remote names 8 and 9 each count as one channel when they are not
                                // empty. VB's CompareString treats a null string as equal to the
                                // empty string.
                                if (Operators.CompareString(GlobalFile.glbProject.RemoteName[8], "", false) != 0)
                                {
                                    this.AnzahlKanäle++;
                                }
                                if (Operators.CompareString(GlobalFile.glbProject.RemoteName[9], "", false) != 0)
                                {
                                    this.AnzahlKanäle++;
                                }
                                // When the channel count is above 18, indices from 19 up to count
                                // minus 1 are also counted. Indices 8 to 18 are covered only by
                                // the two remote-name checks above.
                                if (GlobalFile.GetChannelCount() > 18)
                                {
                                    int ersterKanal = 19;
                                    int letzterKanal = GlobalFile.GetChannelCount() - 1;
                                    for (int j = ersterKanal; j <= letzterKanal; j++)
                                    {
                                        int kanalWert = GlobalFile.glbProject.Kanal[j, 0];
                                        if (kanalWert > 0)
                                        {
                                            this.AnzahlKanäle++;
                                        }
                                    }
                                }
                                // Channels are spread over pages of MaxAnzahlKanäleSeite entries
                                // each, with the division rounded up.
                                if (this.AnzahlKanäle % this.MaxAnzahlKanäleSeite == 0)
                                {
                                    this.MaximalSeiten += this.AnzahlKanäle / this.MaxAnzahlKanäleSeite;
                                }
                                else
                                {
                                    this.MaximalSeiten += this.AnzahlKanäle / this.MaxAnzahlKanäleSeite + 1;
                                }
                                // Both progress counters for the channel pages are reset here, so
                                // the channel chapter starts fresh on every job.
                                this.AnzahlKanäleAct = 0;
                                this.AnzahlKanäleActBCK = 0;
                                // One more page is added when either remote name 8 or 9 still has
                                // text after trimming.
                                if (Operators.CompareString(GlobalFile.glbProject.RemoteName[8].Trim(), "", false) != 0 || Operators.CompareString(GlobalFile.glbProject.RemoteName[9].Trim(), "", false) != 0)
                                {
                                    this.MaximalSeiten++;
                                }
                            }
                            break;
                        case 7:
                            // Seite VDFTexte
                            if (this.chkVDF.Checked == true)
                            {
                                this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                this.AnzahlVDF = 0;
                                int vdfVon = Convert.ToInt32(this.nudVDFVon.Value);
                                int vdfBis = Convert.ToInt32(this.nudVDFBis.Value);
                                this.VDFList.Clear();
                                // Each group in the chosen range has 256 entries, indexed 0 to
                                // 255. Without the "used" filter every entry is listed, so for
                                // example groups 2 to 3 give 512 entries.
                                for (int i = vdfVon; i <= vdfBis; i++)
                                {
                                    int j = 0;
                                    do
                                    {
                                        bool verwendet = false;
                                        // With the filter on, an entry counts as used as soon as
                                        // any tested property differs from its empty state: a
                                        // non-blank name, a non-zero type, coupling, station, data
                                        // area, offset or default, an Anzahl above 1, or a Modus
                                        // above 0.
                                        if (this.chkVerwendet.Checked == true)
                                        {
                                            if (Operators.CompareString(GlobalFile.glbProject.VDF[i, j].GlobalName.Trim(), "", false) != 0)
                                            {
                                                verwendet = true;
                                            }
                                            if (GlobalFile.glbProject.VDF[i, j].VariablenTyp != 0)
                                            {
                                                verwendet = true;
                                            }
                                            if (GlobalFile.glbProject.VDF[i, j].Kopplung != 0)
                                            {
                                                verwendet = true;
                                            }
                                            if (GlobalFile.glbProject.VDF[i, j].StationsNR != 0)
                                            {
                                                verwendet = true;
                                            }
                                            if (GlobalFile.glbProject.VDF[i, j].DatenBereich != 0)
                                            {
                                                verwendet = true;
                                            }
                                            if (GlobalFile.glbProject.VDF[i, j].Offset != 0)
                                            {
                                                verwendet = true;
                                            }
                                            if (GlobalFile.glbProject.VDF[i, j].Anzahl > 1)
                                            {
                                                verwendet = true;
                                            }
                                            if (GlobalFile.glbProject.VDF[i, j].Modus > 0)
                                            {
                                                verwendet = true;
                                            }
                                            if (GlobalFile.glbProject.VDF[i, j].Vorgabe != 0)
                                            {
                                                verwendet = true;
                                            }
                                        }
                                        else
                                        {
                                            verwendet = true;
                                        }
                                        if (verwendet == true)
                                        {
                                            PV_Struct PVD;
                                            // Entries are added in group order and then index
                                            // order. AnzahlVDF always equals the number of entries
                                            // added to VDFList in this run.
                                            PVD = GlobalFile.glbProject.VDF[i, j];
                                            this.VDFList.Add(PVD);
                                            this.AnzahlVDF++;
                                        }
                                        j++;
                                    } while (j <= 255);
                                }
                                // VDF entries are paged at MaxAnzahlvdfSeite per page, with the
                                // division rounded up.
                                if (this.AnzahlVDF % this.MaxAnzahlvdfSeite == 0)
                                {
                                    this.MaximalSeiten += this.AnzahlVDF / this.MaxAnzahlvdfSeite;
                                }
                                else
                                {
                                    this.MaximalSeiten += this.AnzahlVDF / this.MaxAnzahlvdfSeite + 1;
                                }
                            }
                            break;
                        case 8:
                            // Seite Rezepte
                            if (this.chkRezeptur.Checked == true)
                            {
                                this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                // The recipe and logging chapters each take exactly one page.
                                this.MaximalSeiten++;
                            }
                            break;
                        case 9:
                            // Seite Protokollierung
                            if (this.chkProtokollierung.Checked == true)
                            {
                                this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                this.MaximalSeiten++;
                            }
                            break;
                        case 10:
                            // Seiten Meldungen
                            if (this.chkMeldungen.Checked == true)
                            {
                                this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                // The key list is rebuilt and then sorted with TextKeyComparer, as
                                // with the field texts.
                                this.tmpKeyListMeldungen.Clear();
                                foreach (TextKey key in GlobalFile.glbProject.NotificationTextList.Keys)
                                {
                                    TextKey item = key;
                                    this.tmpKeyListMeldungen.Add(item);
                                }
                                this.tmpKeyListMeldungen.Sort(new TextKeyComparer());
                                // The count is taken from the dictionary itself. It matches the
                                // key list just filled from that dictionary's keys.
                                this.AnzahlMeldetexte = GlobalFile.glbProject.NotificationTextList.Count;
                                this.MaxAnzahlMeldetexteSeite = 52;
                                if (this.AnzahlMeldetexte % this.MaxAnzahlMeldetexteSeite == 0)
                                {
                                    this.MaximalSeiten += this.AnzahlMeldetexte / this.MaxAnzahlMeldetexteSeite;
                                }
                                else
                                {
                                    this.MaximalSeiten += this.AnzahlMeldetexte / this.MaxAnzahlMeldetexteSeite + 1;
                                }
                                // The notification chapter takes one page beyond the text pages.
                                // For example, 104 texts give 2 pages at 52 per page plus 1, so 3
                                // pages.
                                this.MaximalSeiten++;
                            }
                            break;
                        case 11:
                            // Seiten Infotexte
                            if (this.chkInfotexte.Checked == true)
                            {
                                this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                this.tmpKeyListInfotexte.Clear();
                                foreach (TextKey key in GlobalFile.glbProject.InfoTextList.Keys)
                                {
                                    TextKey item = key;
                                    this.tmpKeyListInfotexte.Add(item);
                                }
                                this.tmpKeyListInfotexte.Sort(new TextKeyComparer());
                                this.AnzahlInfotexte = this.tmpKeyListInfotexte.Count;
                                this.MaxAnzahlInfotexteSeite = 52;
                                if (this.AnzahlInfotexte % this.MaxAnzahlInfotexteSeite == 0)
                                {
                                    this.MaximalSeiten += this.AnzahlInfotexte / this.MaxAnzahlInfotexteSeite;
                                }
                                else
                                {
                                    this.MaximalSeiten += this.AnzahlInfotexte / this.MaxAnzahlInfotexteSeite + 1;
                                }
                            }
                            break;
                        case 12:
                            // Seiten HTML-STartseite
                            if (this.chkHTML.Checked == true)
                            {
                                this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                // The HTML chapter always has one first page. Pages for pictures
                                // are added only beyond the first 20.
                                this.MaximalSeiten++;
                                // und weitere Seiten wenn mehr als 20 Bilder verwendet werden
                                this.AnzahlBilderHTML = 0;
                                // A missing picture list counts as zero pictures, so no extra
                                // pages are added.
                                if (GlobalFile.glbProject.webRemoteSettings.pictures != null)
                                {
                                    this.AnzahlBilderHTML = GlobalFile.glbProject.webRemoteSettings.pictures.Count;
                                }
                                // Only pictures after the first 20 are paged, at 52 per page. For
                                // example, 80 pictures leave 60, which gives 2 more pages, so the
                                // chapter has 3 pages in total.
                                if (this.AnzahlBilderHTML > 20)
                                {
                                    this.AnzahlBilderHTML -= 20;
                                    this.MaxAnzahlBilderHTMLSeite = 52;
                                    if (this.AnzahlBilderHTML % this.MaxAnzahlBilderHTMLSeite == 0)
                                    {
                                        this.MaximalSeiten += this.AnzahlBilderHTML / this.MaxAnzahlBilderHTMLSeite;
                                    }
                                    else
                                    {
                                        this.MaximalSeiten += this.AnzahlBilderHTML / this.MaxAnzahlBilderHTMLSeite + 1;
                                    }
                                }
                            }
                            break;
                        case 13:
                            // Namelist
                            if (this.chkNamelist.Checked == true)
                            {
                                this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                this.AnzahlNamelist = 0;
                                this.NameList.Clear();
                                // The name list always scans all 256 groups with 256 entries each,
                                // regardless of the VDF range fields. The order of adding is
                                // group, then entry, then bit.
                                int gruppe = 0;
                                do
                                {
                                    int j = 0;
                                    do
                                    {
                                        string text = GlobalFile.glbProject.VDF[gruppe, j].GlobalName.Trim();
                                        string s = text;
                                        // An entry's global name is listed unless it is blank or
                                        // consists only of one, two or four double-quote
                                        // characters.
                                        if (Operators.CompareString(s, "", false) != 0
                                            && Operators.CompareString(s, "\"\"\"\"", false) != 0
                                            && Operators.CompareString(s, "\"", false) != 0
                                            && Operators.CompareString(s, "\"\"", false) != 0)
                                        {
                                            this.AnzahlNamelist++;
                                            // A whole entry is recorded with offset 0 and a width
                                            // of 16.
                                            NamelistvdfStruct TNMP = default(NamelistvdfStruct);
                                            TNMP.Name = text;
                                            TNMP.VDF.Gruppe = gruppe;
                                            TNMP.VDF.PV = j;
                                            TNMP.VDF.Offset = 0;
                                            TNMP.VDF.anzahl = 16;
                                            this.NameList.Add(TNMP);
                                        }
                                        // Each of the 16 bit names is checked separately and
                                        // listed with its bit number as offset and a width of 1.
                                        // This happens even when the entry's global name was
                                        // skipped.
                                        int bit = 0;
                                        do
                                        {
                                            text = GlobalFile.glbProject.VDF[gruppe, j].BitNamen[bit].Trim();
                                            if (Operators.CompareString(text, "", false) != 0)
                                            {
                                                this.AnzahlNamelist++;
                                                NamelistvdfStruct TNMP = default(NamelistvdfStruct);
                                                TNMP.Name = text;
                                                TNMP.VDF.Gruppe = gruppe;
                                                TNMP.VDF.PV = j;
                                                TNMP.VDF.Offset = bit;
                                                TNMP.VDF.anzahl = 1;
                                                this.NameList.Add(TNMP);
                                            }
                                            bit++;
                                        } while (bit <= 15);
                                        j++;
                                    } while (j <= 255);
                                    gruppe++;
                                } while (gruppe <= 255);
                                // The page count depends only on how many names were found, at 52
                                // per page, rounded up. Sorting afterwards does not change it.
                                this.MaxAnzahlNamelistSeite = 52;
                                if (this.AnzahlNamelist % this.MaxAnzahlNamelistSeite == 0)
                                {
                                    this.MaximalSeiten += this.AnzahlNamelist / this.MaxAnzahlNamelistSeite;
                                }
                                else
                                {
                                    this.MaximalSeiten += this.AnzahlNamelist / this.MaxAnzahlNamelistSeite + 1;
                                }
                                // Without the sorted option, the list keeps the scan order of
                                // group, entry and bit.
                                if (this.chkNamelistSorted.Checked == true)
                                {
                                    this.NameList.Sort(new VDFComparer(VDFCompareType.Name));
                                }
                            }
                            break;
                        case 14:
                            // Skript
                            if (this.chkScript.Checked == true)
                            {
                                this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                this.MaximalSeiten++;
                            }
                            break;
                        case 15:
                            // FB-Liste
                            {
                                if (this.chkFB.Checked == true)
                                {
                                    // The FB list chapter uses one page per entry in the global FB
                                    // list. An empty list gives no pages but still sets the start
                                    // page.
                                    int count_fb = GlobalFile.GLB_FB_LIST.Count;
                                    this.StartseiteKapitel[kapitel] = this.MaximalSeiten + 1;
                                    this.MaximalSeiten += count_fb;
                                }
                                break;
                            }
                    }
                    // The loop runs until kapitel passes MaxDruckSchritte. Indices without a case
                    // are only cleared to 0.
                    kapitel++;
                } while (kapitel <= MaxDruckSchritte);
            }
            catch (Exception ex)
            {
                // Any exception shows its full text in a message box. The VB project error is set
                // around this and then cleared.
                ProjectData.SetProjectError(ex);
                Exception fehler = ex;
                Interaction.MsgBox("Error PRINT Pages \r\n" + fehler.ToString(), MsgBoxStyle.OkOnly, null);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Runs after the last page of a job, whether the job ends normally or is cancelled.
        /// </summary>
        private void Document_EndPrint(object sender, PrintEventArgs e)
        {
            // Both step counters go back to zero, so the next print job starts with them at their
            // initial value.
            this.DruckSchritt = 0;
            this.DruckSchritt_SUB = 0;
        }
    }
}
