using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public abstract partial class Feld : System.Windows.Forms.PictureBox
    {
        public string setToolTip()
        {
            string result = string.Empty;
            try
            {
                result = GlobalFile.Language.GetString("*FeldNummer") + ": " + FeldNummer + "\r\n";
                if ((FeldName != string.Empty))
                    result += GlobalFile.Language.GetString("*FeldName") + ": " + FeldName + "\r\n";
                switch (this.ToString())
                {
                    case var @case when @case == GlobalFile.Language.GetString("*field_type_formfarbschalter"):
                        {
                            if (((Feld_FormFarbSchalter)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_FormFarbSchalter)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_FormFarbSchalter)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_FormFarbSchalter)this).Adresse) + "\r\n";
                            break;
                        }

                    case var case1 when case1 == GlobalFile.Language.GetString("*field_type_schalter"):
                        {
                            if (((Feld_Schalter)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_Schalter)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_Schalter)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_Schalter)this).Adresse) + "\r\n";
                            if ((((Feld_Schalter)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_Schalter)this).Funktionstaste + "\r\n";
                            break;
                        }

                    case var case2 when case2 == GlobalFile.Language.GetString("*field_type_dezimal"):
                        {
                            if (((Feld_Dezimal)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_Dezimal)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_Dezimal)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_Dezimal)this).Adresse) + "\r\n";
                            if ((((Feld_Dezimal)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_Dezimal)this).Funktionstaste + "\r\n";
                            break;
                        }

                    case var case3 when case3 == GlobalFile.Language.GetString("*field_type_analogbalken"):
                        {
                            if (((Feld_AnalogBalken)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_AnalogBalken)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_AnalogBalken)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_AnalogBalken)this).Adresse) + "\r\n";
                            if ((((Feld_AnalogBalken)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_AnalogBalken)this).Funktionstaste + "\r\n";
                            break;
                        }

                    case var case4 when case4 == GlobalFile.Language.GetString("*field_type_meldetext"):
                        {
                            if (((Feld_MeldeText)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_MeldeText)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_MeldeText)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_MeldeText)this).Adresse) + "\r\n";
                            break;
                        }

                    case var case5 when case5 == GlobalFile.Language.GetString("*field_type_menu"):
                        {
                            if (((Feld_Menü)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_Menü)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_Menü)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_Menü)this).Adresse) + "\r\n";
                            if ((((Feld_Menü)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_Menü)this).Funktionstaste + "\r\n";
                            {
                                var withBlock = (Feld_Menü)this;
                                if ((withBlock.Bildaufruf != ""))
                                {
                                    if ((withBlock.Bildaufruf == "-1"))
                                        result += GlobalFile.Language.GetString("*Bildaufruf") + ": " + GlobalFile.Language.GetString("*vorherigesBild") + "\r\n";
                                    else if ((withBlock.Bildaufruf.ToLower().StartsWith("bib")))
                                        result += GlobalFile.Language.GetString("*Bildaufruf") + ": " + GlobalFile.Language.GetString("*BildInBild") + " " + (Conversion.Val(withBlock.Bildaufruf.Substring(3)) + 1) + "\r\n";
                                    else
                                        result += GlobalFile.Language.GetString("*Bildaufruf") + ": " + GlobalFile.Language.GetString("*BildAbsolut") + " " + (Conversion.Val(withBlock.Bildaufruf) + 1) + "\r\n";
                                }
                            }

                            break;
                        }

                    case var case6 when case6 == GlobalFile.Language.GetString("*field_type_aufruf"):
                        {
                            if (((Feld_Aufruf)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_Aufruf)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_Aufruf)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_Aufruf)this).Adresse) + "\r\n";
                            if ((((Feld_Aufruf)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_Aufruf)this).Funktionstaste + "\r\n";
                            if ((((Feld_Aufruf)this).AufrufLink != ""))
                                result += GlobalFile.Language.GetString("*Aufruf") + ": " + ((Feld_Aufruf)this).AufrufLink + "\r\n";
                            break;
                        }

                    case var case7 when case7 == GlobalFile.Language.GetString("*field_type_applikationende"):
                        {
                            if (((Feld_ApplikationEnde)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_ApplikationEnde)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_ApplikationEnde)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_ApplikationEnde)this).Adresse) + "\r\n";
                            if ((((Feld_ApplikationEnde)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_ApplikationEnde)this).Funktionstaste + "\r\n";
                            switch (((Feld_ApplikationEnde)this).Aktion)
                            {
                                case 0:
                                    {
                                        result += GlobalFile.Language.GetString("*AppEnde_NoShutDown") + "\r\n";
                                        break;
                                    }

                                case 1:
                                    {
                                        result += GlobalFile.Language.GetString("*AppEnde_ShutDown") + "\r\n";
                                        break;
                                    }

                                case 2:
                                    {
                                        result += GlobalFile.Language.GetString("*AppEnde_ShutDown_with_MSGBOX") + "\r\n";
                                        break;
                                    }
                            }

                            break;
                        }

                    case var case8 when case8 == GlobalFile.Language.GetString("*field_report_text"):
                        {
                            if (((Feld_TextReport)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_TextReport)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_TextReport)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_TextReport)this).Adresse) + "\r\n";
                            if ((((Feld_TextReport)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_TextReport)this).Funktionstaste + "\r\n";
                            result += GlobalFile.Language.GetString("*AufrufParameter") + ": " + ((Feld_TextReport)this).AufrufParameter + "\r\n";
                            break;
                        }

                    case var case9 when case9 == GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"):
                        {
                            if ((((Feld_RezeptSpeichern)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_RezeptSpeichern)this).Funktionstaste + "\r\n";
                            result += GlobalFile.Language.GetString("*RezeptSegment") + ": " + Conversions.ToString(((Feld_RezeptSpeichern)this).RezeptSegment) + "\r\n";
                            break;
                        }

                    case var case10 when case10 == GlobalFile.Language.GetString("*field_rezept_rezeptladen"):
                        {
                            if ((((Feld_RezeptLaden)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_RezeptLaden)this).Funktionstaste + "\r\n";
                            result += GlobalFile.Language.GetString("*RezeptSegment") + ": " + Conversions.ToString(((Feld_RezeptLaden)this).RezeptSegment) + "\r\n";
                            break;
                        }

                    case var case11 when case11 == GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"):
                        {
                            if ((((Feld_RezeptLöschen)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_RezeptLöschen)this).Funktionstaste + "\r\n";
                            result += GlobalFile.Language.GetString("*RezeptSegment") + ": " + Conversions.ToString(((Feld_RezeptLöschen)this).RezeptSegment) + "\r\n";
                            break;
                        }

                    case var case12 when case12 == GlobalFile.Language.GetString("*field_type_zeit"):
                        {
                            if (((Feld_Zeit)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_Zeit)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_Zeit)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_Zeit)this).Adresse) + "\r\n";
                            if ((((Feld_Zeit)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_Zeit)this).Funktionstaste + "\r\n";
                            break;
                        }

                    case var case13 when case13 == GlobalFile.Language.GetString("*field_type_datum"):
                        {
                            if (((Feld_Datum)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_Datum)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_Datum)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_Datum)this).Adresse) + "\r\n";
                            if ((((Feld_Datum)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_Datum)this).Funktionstaste + "\r\n";
                            break;
                        }

                    case var case14 when case14 == GlobalFile.Language.GetString("*field_type_asciistring"):
                        {
                            if (((Feld_ASCII)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_ASCII)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_ASCII)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_ASCII)this).Adresse) + "\r\n";
                            if ((((Feld_ASCII)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_ASCII)this).Funktionstaste + "\r\n";
                            break;
                        }

                    case var case15 when case15 == GlobalFile.Language.GetString("*field_type_linienanimation"):
                        {
                            if (((Feld_LinienAnimation)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_LinienAnimation)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_LinienAnimation)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_LinienAnimation)this).Adresse) + "\r\n";
                            break;
                        }

                    case var case16 when case16 == GlobalFile.Language.GetString("*field_type_taster"):
                        {
                            if (((Feld_Taster)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_Taster)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_Taster)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_Taster)this).Adresse) + "\r\n";
                            if ((((Feld_Taster)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_Taster)this).Funktionstaste + "\r\n";
                            break;
                        }

                    case var case17 when case17 == GlobalFile.Language.GetString("*field_type_proformat"):
                        {
                            result += GlobalFile.Language.GetString("*VarString") + ": " + ((Feld_ProFormat)this).VariableZeichenkette + "\r\n";
                            break;
                        }

                    case var case18 when case18 == GlobalFile.Language.GetString("*field_type_liniendiagramm"):
                        {
                            if (((Feld_LinienDiagramm)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_LinienDiagramm)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_LinienDiagramm)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_LinienDiagramm)this).Adresse) + "\r\n";
                            break;
                        }

                    case var case19 when case19 == GlobalFile.Language.GetString("*field_type_symbolanimation"):
                        {
                            result += GlobalFile.Language.GetString("*Symbol") + ": " + ((Feld_SymbolAnimation)this).Symbol.ToToolTipString() + "\r\n";
                            break;
                        }

                    case var case20 when case20 == GlobalFile.Language.GetString("*field_type_bildformat"):
                        {
                            if (((Feld_BildFormat)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_BildFormat)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_BildFormat)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_BildFormat)this).Adresse) + "\r\n";
                            break;
                        }

                    case var case21 when case21 == GlobalFile.Language.GetString("*field_type_tastentransfer"):
                        {
                            if (((Feld_Tastentransfer)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_Tastentransfer)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_Tastentransfer)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_Tastentransfer)this).Adresse) + "\r\n";
                            if ((((Feld_Tastentransfer)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_Tastentransfer)this).Funktionstaste + "\r\n";
                            result += GlobalFile.Language.GetString("*Sichtbar") + ": " + Conversions.ToString(((Feld_Tastentransfer)this).isVisible) + "\r\n";
                            break;
                        }

                    case var case22 when case22 == GlobalFile.Language.GetString("*field_report_db"):
                        {
                            if (((Feld_DBReport)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_DBReport)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_DBReport)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_DBReport)this).Adresse) + "\r\n";
                            if ((((Feld_DBReport)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_DBReport)this).Funktionstaste + "\r\n";
                            result += GlobalFile.Language.GetString("*Datenbankauswahlnach") + ": " + Conversions.ToString(((Feld_DBReport)this).DBAuswahl) + "\r\n";
                            result += GlobalFile.Language.GetString("*AufrufParameter") + ": " + ((Feld_DBReport)this).AufrufParameter + "\r\n";
                            break;
                        }

                    case var case23 when case23 == GlobalFile.Language.GetString("*field_type_protokollblock"):
                        {
                            if (((Feld_Protokollblock)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_Protokollblock)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_Protokollblock)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_Protokollblock)this).Adresse) + "\r\n";
                            break;
                        }

                    case var case24 when case24 == GlobalFile.Language.GetString("*field_type_kreiszeiger"):
                        {
                            if (((Feld_KreisZeiger)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_KreisZeiger)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_KreisZeiger)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_KreisZeiger)this).Adresse) + "\r\n";
                            break;
                        }

                    case var case25 when case25 == GlobalFile.Language.GetString("*field_type_tabelle"):
                        {
                            if (((Feld_Tabelle)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_Tabelle)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_Tabelle)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_Tabelle)this).Adresse) + "\r\n";
                            break;
                        }

                    case var case26 when case26 == GlobalFile.Language.GetString("*field_type_bezeichnung"):
                        {
                            break;
                        }

                    case var case27 when case27 == GlobalFile.Language.GetString("*field_type_menüschalter"):
                        {
                            if (((Feld_MenüSchalter)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_MenüSchalter)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_MenüSchalter)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_MenüSchalter)this).Adresse) + "\r\n";
                            if ((((Feld_MenüSchalter)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_MenüSchalter)this).Funktionstaste + "\r\n";
                            {
                                var withBlock1 = (Feld_MenüSchalter)this;
                                if ((withBlock1.Bildaufruf != ""))
                                {
                                    if ((withBlock1.Bildaufruf == "-1"))
                                        result += GlobalFile.Language.GetString("*Bildaufruf") + ": " + GlobalFile.Language.GetString("*vorherigesBild") + "\r\n";
                                    else if ((withBlock1.Bildaufruf.ToLower().StartsWith("bib")))
                                        result += GlobalFile.Language.GetString("*Bildaufruf") + ": " + GlobalFile.Language.GetString("*BildInBild") + " " + (Conversion.Val(withBlock1.Bildaufruf.Substring(3)) + 1) + "\r\n";
                                    else
                                        result += GlobalFile.Language.GetString("*Bildaufruf") + ": " + GlobalFile.Language.GetString("*BildAbsolut") + " " + (Conversion.Val(withBlock1.Bildaufruf) + 1) + "\r\n";
                                }
                            }

                            break;
                        }

                    case var case28 when case28 == GlobalFile.Language.GetString("*field_type_media"):
                        {
                            if (((Feld_Media)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_Media)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_Media)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_Media)this).Adresse) + "\r\n";
                            break;
                        }

                    case var case29 when case29 == GlobalFile.Language.GetString("*field_type_bitschalter"):
                        {
                            if (((Feld_BitSchalter)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_BitSchalter)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_BitSchalter)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_BitSchalter)this).Adresse) + "\r\n";
                            if ((((Feld_BitSchalter)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_BitSchalter)this).Funktionstaste + "\r\n";
                            break;
                        }

                    case var case30 when case30 == GlobalFile.Language.GetString("*field_type_meldestatistik"):
                        {
                            if (((Feld_MeldeStatistik)this).Adresse.BitAnzahl > 0)
                                result += GlobalFile.Language.GetString("*Adresse") + ": " + ((Feld_MeldeStatistik)this).Adresse.ToToolTipString() + "\r\n";
                            if (GlobalFile.MakeInfoFromPV(((Feld_MeldeStatistik)this).Adresse) != "")
                                result += GlobalFile.MakeInfoFromPV(((Feld_MeldeStatistik)this).Adresse) + "\r\n";
                            if ((((Feld_MeldeStatistik)this).Funktionstaste != GlobalFile.Language.GetString("*None")))
                                result += GlobalFile.Language.GetString("*Funktionstaste") + ": " + ((Feld_MeldeStatistik)this).Funktionstaste + "\r\n";
                            break;
                        }

                    case var case31 when case31 == GlobalFile.Language.GetString("*field_type_container"):
                        {
                            break;
                        }

                    case var case32 when case32 == GlobalFile.Language.GetString("*field_type_chart"):
                        {
                            break;
                        }

                    case var case33 when case33 == GlobalFile.Language.GetString("*field_type_timeline"):
                        {
                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }

            return result;
        }
    }
}
