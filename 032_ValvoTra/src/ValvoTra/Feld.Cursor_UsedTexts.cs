/*
 * Maps a field's type string to a mouse cursor loaded from the application's cursor folder. It
 * also collects the text numbers and info text numbers that a field refers to, or that a container
 * and all its nested fields refer to. The cursor lookup compares the type string against entries
 * of the language table, so GlobalFile.Language must be loaded before it is called. Both
 * collectors dispatch on numericValue(), cast this to the matching field class and gather numbers
 * without duplicates, recursing through the child list for containers. An exception is written to
 * the error log and shown to the user, and the list gathered so far is still returned.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    /// <summary>
    /// basis class for alle field editors
    /// contains methods handling cursors, used fields and used approbriated used infotexts
    /// contains basiscs for setting infotexts
    /// </summary>
    public abstract partial class Feld : PictureBox
    {
        /// <summary>
        ///  returns cursor according to given type of field
        /// </summary>
        /// <param name="fieldType">type of field</param>
        /// <returns>cursor of field type</returns>
        public static Cursor getFieldCursor(string fieldType)
        {
            // The handle stays IntPtr.Zero when no case below matches or when
            // ModApi.LoadCursorFromFile returns IntPtr.Zero, and both outcomes end in
            // Cursors.Default after the switch.
            IntPtr cursor = IntPtr.Zero;        // assume failure
            // The cases are tested from top to bottom, and each guard looks up its localized type
            // name from GlobalFile.Language at the moment of the call, so the match follows the
            // currently loaded language. The first guard whose text equals fieldType wins, which
            // decides the cursor if two keys ever translate to the same text. The == comparison is
            // ordinal and case sensitive, so a type string that differs from the translation only
            // in letter case matches nothing and gets the default cursor.
            switch (fieldType)
            {
                case var @case when @case == GlobalFile.Language.GetString("*field_type_asciistring"):
                    {
                        // The cursor path is GlobalFile.SysPath followed by the Cursors folder and
                        // a file named after the field kind, so each .cur file must exist under
                        // that folder with exactly this name for a specific cursor to appear.
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_ASCII.cur");
                        break;
                    }
                case var case1 when case1 == GlobalFile.Language.GetString("*field_type_schalter"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Schalter.cur");
                        break;
                    }
                case var case2 when case2 == GlobalFile.Language.GetString("*field_type_bitschalter"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_BitSchalter.cur");
                        break;
                    }
                case var case3 when case3 == GlobalFile.Language.GetString("*field_type_dezimal"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Dezimal.cur");
                        break;
                    }
                case var case4 when case4 == GlobalFile.Language.GetString("*field_type_menu"):
                    {
                        // The menu and menu switch cursor files have an umlaut in their names, so
                        // the files on disk must carry the same characters for the load to
                        // succeed.
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Menü.cur");
                        break;
                    }
                case var case5 when case5 == GlobalFile.Language.GetString("*field_type_menüschalter"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_MenüSchalter.cur");
                        break;
                    }
                case var case6 when case6 == GlobalFile.Language.GetString("*field_type_analogbalken"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_AnalogBalken.cur");
                        break;
                    }
                case var case7 when case7 == GlobalFile.Language.GetString("*field_type_meldetext"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_MeldeText.cur");
                        break;
                    }
                case var case8 when case8 == GlobalFile.Language.GetString("*field_type_aufruf"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Aufruf.cur");
                        break;
                    }
                case var case9 when case9 == GlobalFile.Language.GetString("*field_type_applikationende"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_ApplikationEnde.cur");
                        break;
                    }
                // The two report cases look up keys that start with *field_report_ rather than
                // *field_type_, so the type string passed in has to equal the translation of those
                // keys.
                case var case10 when case10 == GlobalFile.Language.GetString("*field_report_text"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_TextReport.cur");
                        break;
                    }
                case var case11 when case11 == GlobalFile.Language.GetString("*field_report_db"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_DBReport.cur");
                        break;
                    }
                case var case12 when case12 == GlobalFile.Language.GetString("*field_type_meldestatistik"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_MeldeStatistik.cur");
                        break;
                    }
                // The three recipe cases also use their own key prefix, *field_rezept_, and each
                // loads its own cursor file for load, save and delete.
                case var case13 when case13 == GlobalFile.Language.GetString("*field_rezept_rezeptladen"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_RezeptLaden.cur");
                        break;
                    }
                case var case14 when case14 == GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_RezeptSpeichern.cur");
                        break;
                    }
                case var case15 when case15 == GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_RezeptLöschen.cur");
                        break;
                    }
                case var case16 when case16 == GlobalFile.Language.GetString("*field_type_zeit"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Zeit.cur");
                        break;
                    }
                case var case17 when case17 == GlobalFile.Language.GetString("*field_type_formfarbschalter"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_FormFarbSchalter.cur");
                        break;
                    }
                case var case18 when case18 == GlobalFile.Language.GetString("*field_type_datum"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Datum.cur");
                        break;
                    }
                // The line animation type is drawn with the Feld_Linienformat cursor file, so the
                // key name and the file name differ here.
                case var case19 when case19 == GlobalFile.Language.GetString("*field_type_linienanimation"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Linienformat.cur");
                        break;
                    }
                case var case20 when case20 == GlobalFile.Language.GetString("*field_type_liniendiagramm"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Liniendiagramm.cur");
                        break;
                    }
                case var case21 when case21 == GlobalFile.Language.GetString("*field_type_taster"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Taster.cur");
                        break;
                    }
                case var case22 when case22 == GlobalFile.Language.GetString("*field_type_proformat"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_ProFormat.cur");
                        break;
                    }
                case var case23 when case23 == GlobalFile.Language.GetString("*field_type_symbolanimation"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_SymbolAnimation.cur");
                        break;
                    }
                case var case24 when case24 == GlobalFile.Language.GetString("*field_type_bildformat"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_BildFormat.cur");
                        break;
                    }
                case var case25 when case25 == GlobalFile.Language.GetString("*field_type_tastentransfer"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Tastentransfer.cur");
                        break;
                    }
                case var case26 when case26 == GlobalFile.Language.GetString("*field_type_protokollblock"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_ProtokollBlock.cur");
                        break;
                    }
                case var case27 when case27 == GlobalFile.Language.GetString("*field_type_tabelle"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Tabelle.cur");
                        break;
                    }
                case var case28 when case28 == GlobalFile.Language.GetString("*field_type_kreiszeiger"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_KreisZeiger.cur");
                        break;
                    }
                case var case29 when case29 == GlobalFile.Language.GetString("*field_type_bezeichnung"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Bezeichnung.cur");
                        break;
                    }
                case var case30 when case30 == GlobalFile.Language.GetString("*field_type_media"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Media.cur");
                        break;
                    }
                case var case31 when case31 == GlobalFile.Language.GetString("*field_type_linienschreiber"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Linienschreiber.cur");
                        break;
                    }
                case var case32 when case32 == GlobalFile.Language.GetString("*field_type_skala"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Skala.cur");
                        break;
                    }
                case var case33 when case33 == GlobalFile.Language.GetString("*field_type_dbdataprovider"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_DBDataProvider.cur");
                        break;
                    }
                case var case34 when case34 == GlobalFile.Language.GetString("*field_type_systemfeld"):
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"\Cursors\Feld_Systemfeld.cur");
                        break;
                    }

                case var case37 when case37 == GlobalFile.Language.GetString("*field_type_logview"): // Logviewer
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"Cursors\Feld_LogView.cur");
                        break;
                    }
                case var case38 when case38 == GlobalFile.Language.GetString("*field_type_chart"): // chartViewer
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"Cursors\Feld_chart.cur");
                        break;
                    }
                case var case39 when case39 == GlobalFile.Language.GetString("*field_type_timeline"): // timelineViewer
                    {
                        cursor = ModApi.LoadCursorFromFile(GlobalFile.SysPath + @"Cursors\Feld_timeline.cur");
                        break;
                    }

            }

            // if no appropriate cursor was found...
            if (cursor == IntPtr.Zero)
            {
                // ... set default
                return Cursors.Default;
            }
            else
            {
                // ... else set specific cursor
                return new Cursor(cursor);
            }
        }

        /// <summary>
        /// all used infotext keys are stored in the text numbers 'TextNr' of every field type
        /// this main method returns a list of all used infotext keys
        /// </summary>
        /// <returns>list of all used infotext keys</returns>
        public List<int> GetUsedFieldTexts()
        {
            // The result keeps numbers in the order they are first met. It is returned even when
            // an exception stops the collection part way, so a caller always gets a list, possibly
            // empty or partial, and never null.
            var RS = new List<int>();
            try
            {
                // numericValue() selects the field kind, and each case casts this to the class it
                // expects; a field whose code does not fit its real class throws
                // InvalidCastException, which the catch below logs and shows. Codes with no case,
                // such as 13 to 18 or 20 to 23, leave the list empty.
                switch (numericValue())
                {
                    // A switch field holds eight text slots, indexes 0 to 7, read through
                    // get_TextNr.
                    case 1:
                        {
                            // Schalter holen
                            var v = (Feld_Schalter)this;
                            // Text numbers count only while AnzeigeAls is 0; in any other display
                            // mode this field adds nothing to the result.
                            if (v.AnzeigeAls == 0)
                            {
                                for (int i = 0; i <= 7; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    // A slot value of 0 or below means no text is assigned and is
                                    // skipped, and Contains keeps each number once. For example,
                                    // slots 5, 0, 5, 7 followed by four zeros yield the list [5,
                                    // 7].
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }
                    case 2:
                        {
                            // Bitschalter holen
                            var v = (Feld_BitSchalter)this;
                            // The bit switch follows the same rule as the switch above: eight
                            // slots, collected only in display mode 0.
                            if (v.AnzeigeAls == 0)
                            {
                                for (int i = 0; i <= 7; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }
                    // Codes 3, 4 and 5 share one empty block and contribute no text numbers.
                    case 3:
                    case 4:
                    case 5:
                        {
                            //nix dabei
                            break;
                        }
                    case 6:
                        {
                            // Menu holen
                            var v = (Feld_Menü)this;
                            if (v.AnzeigeAls == 0)
                            {
                                // Menu, call, application end, text report, recipe, key transfer,
                                // database report, message statistics and data provider fields all
                                // read two slots, indexes 0 and 1, under the same display mode and
                                // value rules.
                                for (int i = 0; i <= 1; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }
                    case 7:
                        {
                            // Aufruf holen
                            var v = (Feld_Aufruf)this;
                            if (v.AnzeigeAls == 0)
                            {
                                for (int i = 0; i <= 1; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }
                    case 8:
                        {
                            // Applikation Ende holen
                            var v = (Feld_ApplikationEnde)this;
                            if (v.AnzeigeAls == 0)
                            {
                                for (int i = 0; i <= 1; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }
                    case 9:
                        {
                            // TextReportViewer
                            var v = (Feld_TextReport)this;
                            if (v.AnzeigeAls == 0)
                            {
                                for (int i = 0; i <= 1; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }
                    case 10:
                        {
                            // RezeptSpeichern holen
                            var v = (Feld_RezeptSpeichern)this;
                            if (v.AnzeigeAls == 0)
                            {
                                for (int i = 0; i <= 1; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }
                    case 11:
                        {
                            // RezeptLaden holen
                            var v = (Feld_RezeptLaden)this;
                            if (v.AnzeigeAls == 0)
                            {
                                for (int i = 0; i <= 1; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }
                    case 12:
                        {
                            // RezeptLöschen holen
                            var v = (Feld_RezeptLöschen)this;
                            if (v.AnzeigeAls == 0)
                            {
                                for (int i = 0; i <= 1; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }
                    case 19:
                        {
                            // Taster holen
                            var v = (Feld_Taster)this;
                            if (v.AnzeigeAls == 0)
                            {
                                // The push button reads eight slots like the switch, again only
                                // while AnzeigeAls is 0.
                                for (int i = 0; i <= 7; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }
                    case 24:
                        {
                            // Tastentransfer holen
                            var v = (Feld_Tastentransfer)this;
                            if (v.AnzeigeAls == 0)
                            {
                                for (int i = 0; i <= 1; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }
                    case 25:
                        {
                            // DB Report holen
                            var v = (Feld_DBReport)this;
                            if (v.AnzeigeAls == 0)
                            {
                                for (int i = 0; i <= 1; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }
                    case 28:
                        {
                            // Meldestatistik holen
                            var v = (Feld_MeldeStatistik)this;
                            if (v.AnzeigeAls == 0)
                            {
                                for (int i = 0; i <= 1; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }
                    case 30:
                        {
                            // Bezeichnung holen
                            var v = (Feld_Bezeichnung)this;
                            // The label keeps a single TextNr property and takes it whatever the
                            // display mode; a value of 0 or less adds nothing.
                            if (v.TextNr > 0 && !RS.Contains(v.TextNr))
                            {
                                RS.Add(v.TextNr);
                            }
                            break;
                        }
                    case 31:
                        {
                            // MenüSchalter holen
                            var v = (Feld_MenüSchalter)this;
                            if (v.AnzeigeAls == 0)
                            {
                                for (int i = 0; i <= 7; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }
                    case 35:
                        {
                            // Skala holen
                            var v = (Skala)this;
                            // The scale also contributes its single TextNr without a display mode
                            // check, under the same greater than zero rule.
                            if (v.TextNr > 0 && !RS.Contains(v.TextNr))
                            {
                                RS.Add(v.TextNr);
                            }
                            break;
                        }
                    case 36:
                        {
                            // DBDataProvider holen
                            var v = (DBDataProvider)this;
                            if (v.AnzeigeAls == 0)
                            {
                                for (int i = 0; i <= 1; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }
                    case 37:
                        {
                            // Systemfeld holen
                            var v = (Systemfeld)this;
                            if (v.AnzeigeAls == 0)
                            {
                                // The system field reads three slots, indexes 0 to 2, and only in
                                // display mode 0.
                                for (int i = 0; i <= 2; i++)
                                {
                                    int TNr = v.get_TextNr(i);
                                    if (TNr > 0 && !RS.Contains(TNr))
                                    {
                                        RS.Add(TNr);
                                    }
                                }
                            }
                            break;
                        }

                    // und alle anderen Felder zwischen 37 und 99 sind keine TNr besitzenden Felder
                    case 99:
                        {
                            // normaler Container
                            var v = (Container)this;
                            // getData() supplies the container's child fields; a null data object,
                            // a null list or an empty list leaves the result empty.
                            ContainerData Data = v.getData();
                            if (Data != null && Data.FieldList != null && Data.FieldList.Count > 0)
                            {
                                var tmp = new List<int>();
                                // Each child is asked for its own numbers, so a nested container
                                // runs the same code on its own children and the whole tree is
                                // walked depth first. A child that throws logs and shows its own
                                // error and returns what it had gathered, and the loop carries on
                                // with the next child.
                                foreach (Feld F in Data.FieldList)
                                {
                                    // Clear empties the list returned by the previous child, whose
                                    // numbers are already merged into RS; the next line replaces
                                    // tmp with the fresh list returned for the current child.
                                    tmp.Clear();
                                    tmp = F.GetUsedFieldTexts();
                                    if (tmp != null && tmp.Count > 0)
                                    {
                                        foreach (int TNr in tmp)
                                        {
                                            // Merging through Contains removes numbers shared by
                                            // several children. For example, children returning
                                            // [3, 4] and [4, 9] give [3, 4, 9], in first-seen
                                            // order.
                                            if (!RS.Contains(TNr))
                                            {
                                                RS.Add(TNr);
                                            }
                                        }
                                    }
                                }
                            }

                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                // The full exception text, stack trace included, goes to the error log, and only
                // the message appears in an exclamation box, which waits for the user to close it
                // before the partial list is returned.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
            return RS;
        }

        /// <summary>
        /// all used approbriated infotext keys are stored variable 'InfoText' in this specific field type
        /// this main method returns a list of all used approbriated infotext keys
        /// </summary>
        /// <returns>list of all used approbriated infotext keys</returns>
        public List<int> GetUsedInfoTexts()
        {
            // Unlike the text number collector, every field kind other than a container adds
            // exactly one entry here, with no display mode check.
            var RS = new List<int>();
            try
            {
                // Only code 99 is handled as a container; every other code, including codes the
                // method above ignores, falls to the default branch.
                switch (numericValue())
                {
                    case 99:
                        {
                            // normaler Container
                            var v = (Container)this;
                            // An empty or missing child list leaves the result empty, just as in
                            // the text number collector.
                            ContainerData Data = v.getData();
                            if (Data != null && Data.FieldList != null && Data.FieldList.Count > 0)
                            {
                                var tmp = new List<int>();
                                foreach (Feld F in Data.FieldList)
                                {
                                    tmp.Clear();
                                    // The call recurses into each child, so nested containers
                                    // contribute the info texts of all their descendants.
                                    tmp = F.GetUsedInfoTexts();
                                    if (tmp != null && tmp.Count > 0)
                                    {
                                        foreach (int TNr in tmp)
                                        {
                                            // Children with the same info text number appear once;
                                            // for example, three children with InfoText 2, 2 and 6
                                            // give [2, 6].
                                            if (!RS.Contains(TNr))
                                            {
                                                RS.Add(TNr);
                                            }
                                        }
                                    }
                                }
                            }
                            break;
                        }
                    default:
                        {
                            // InfoText is added without a range check, so a field whose InfoText
                            // is 0 puts 0 into the list; duplicates are only removed by the
                            // container merge above.
                            RS.Add(InfoText);
                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                // Errors are handled as in the text number collector: logged in full, shown by
                // message, and followed by returning what was gathered.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
            return RS;
        }
    }
}
