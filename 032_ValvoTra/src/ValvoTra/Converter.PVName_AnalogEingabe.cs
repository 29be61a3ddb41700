/*
 * Holds two property-grid converters. PVNameConverter takes a typed name and searches the
 * project's 256 by 256 VDF table for a matching global name or one of sixteen bit names. From the
 * hit it derives a variable, signal, bit and bit width, and writes a new PVADR by reflection into
 * the mapped address property of every edited Feld. Its ConvertFrom returns null on every path, so
 * its effect is that write. AnalogEingabeConverter translates InputMethod values to and from texts
 * looked up through GlobalFile.Language, and offers all eleven texts as a drop-down.
 */
using System;

namespace ValvoTra
{
    /// <summary>
    /// Only ConvertFrom is overridden; the rest of the behaviour comes from StringConverter.
    /// </summary>
    public class PVNameConverter : System.ComponentModel.StringConverter
    {

        public PVNameConverter() : base()
        {
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            // These hold the search result: variable index, signal index, bit index and bit width.
            // They are only used once lb_Found is true.
            int li_V = 0;
            int li_S = 0;
            int li_B = 0;
            int li_Bittype = 0;
            try
            {
                // Null or non-string input skips all work and falls through to the final return
                // null.
                if (value != null && value is string)
                {
                    // Surrounding blanks are removed here, and table names are trimmed the same
                    // way below, so " Pump1 " matches a stored "Pump1".
                    string lstr_Value = ((string)value).Trim();
                    // Input made only of whitespace is empty after trimming and goes straight to
                    // the final return null, with no Feld changed.
                    if (lstr_Value != null && lstr_Value != string.Empty)
                    {
                        bool lb_Found = false;
                        // The outer loop walks variables 0 to 255 and the inner loop walks signals
                        // 0 to 255, so up to 65,536 cells are checked. Each cell is checked
                        // against its global name and then against its sixteen bit names.
                        for (int li_Variable = 0; li_Variable <= 255; li_Variable++)
                        {
                            for (int li_Signal = 0; li_Signal <= 255; li_Signal++)
                            {
                                //(auf Gleichheit prüfen)
                                string element = GlobalFile.glbProject.VDF[li_Variable, li_Signal].GlobalName;
                                if (element != null)
                                {
                                    element = element.Trim();
                                }

                                // With ignoreCase true, letter case does not matter. A null global
                                // name never equals the non-empty input, because Compare orders
                                // null before any string.
                                if (string.Compare(lstr_Value, element, true) == 0)
                                {
                                    li_V = li_Variable;
                                    li_S = li_Signal;
                                    // A whole-variable match addresses from bit 0; the width then
                                    // comes from the variable type.
                                    li_B = 0;

                                    switch (GlobalFile.glbProject.VDF[li_Variable, li_Signal].VariablenTyp)
                                    {
                                        case GlobalDefinitions.Variable_Type.ANALOG_BYTE:
                                            // A byte variable is given width 8 here.
                                            li_Bittype = 8;
                                            break;

                                        // INT and WORD both take 16 bits and DINT and FLOAT take
                                        // 32; any type not listed falls to the default of 16.
                                        case GlobalDefinitions.Variable_Type.ANALOG_INT:
                                        case GlobalDefinitions.Variable_Type.ANALOG_WORD:
                                            li_Bittype = 16;
                                            break;

                                        case GlobalDefinitions.Variable_Type.ANALOG_DINT:
                                        case GlobalDefinitions.Variable_Type.ANALOG_FLOAT:
                                            li_Bittype = 32;
                                            break;

                                        case GlobalDefinitions.Variable_Type.ANALOG_COUNT:
                                            // The width is (Anzahl + 1) times 16; for example,
                                            // Anzahl 3 gives (3 + 1) * 16 = 64.
                                            li_Bittype = (GlobalFile.glbProject.VDF[li_Variable, li_Signal].Anzahl + 1) * 16;
                                            break;
                                        default:
                                            li_Bittype = 16;
                                            break;
                                    }
                                    lb_Found = true;
                                    // This break leaves only the signal loop; the lb_Found check
                                    // after that loop ends the variable loop too.
                                    break;
                                }
                                else
                                {
                                    // Bit-Namen prüfen
                                    for (int li_Bit = 0; li_Bit <= 15; li_Bit++)
                                    {
                                        // The sixteen bit names of a cell, indices 0 to 15, are
                                        // tried only when its global name did not match.
                                        string Bit = GlobalFile.glbProject.VDF[li_Variable, li_Signal].BitNamen[li_Bit];
                                        if (Bit != null)
                                        {
                                            Bit = Bit.Trim();
                                        }

                                        // This uses the same case-insensitive comparison as above,
                                        // so null bit names never match.
                                        if (string.Compare(lstr_Value, Bit, true) == 0)
                                        {
                                            li_V = li_Variable;
                                            li_S = li_Signal;
                                            li_B = li_Bit;
                                            // A bit-name hit records the bit index and a width of
                                            // 1; for example, a match on BitNamen[5] gives li_B 5
                                            // and li_Bittype 1.
                                            li_Bittype = 1;
                                            lb_Found = true;
                                            // This break ends only the bit loop. The signal loop
                                            // carries on with the next signal, and the variable
                                            // loop stops once that pass finishes because lb_Found
                                            // is set.
                                            break;
                                        }
                                    }
                                }
                            }
                            if (lb_Found == true)
                            {
                                break;
                            }
                        }

                        if (lb_Found == true)
                        {
                            string lstr_BA = string.Empty;
                            // The grid property being edited decides which Feld property receives
                            // the address. If context or its PropertyDescriptor is null, the
                            // exception is caught and logged below.
                            string name    = context.PropertyDescriptor.Name;
                            // For example, editing "AdressInfoMin" writes to the Feld property
                            // "MinWertAdresse". A descriptor name not in this chain leaves lstr_BA
                            // empty, and nothing is written.
                            if (name == "AdressInfo")
                            {
                                lstr_BA = "Adresse";
                            }
                            else if (name == "AdressInfoMin")
                            {
                                lstr_BA = "MinWertAdresse";
                            }
                            else if (name == "AdressInfoMax")
                            {
                                lstr_BA = "MaxWertAdresse";
                            }
                            else if (name == "AdressInfoMinGW")
                            {
                                lstr_BA = "MinGWAdresse";
                            }
                            else if (name == "AdressInfoMaxGW")
                            {
                                lstr_BA = "MaxGWAdresse";
                            }
                            else if (name == "StatusAdressInfo")
                            {
                                lstr_BA = "StatusAdresse";
                            }
                            else if (name == "DarstAdressInfo")
                            {
                                lstr_BA = "DarstellungAdresse";
                            }
                            else if (name == "AnzahlMesswerteInfo")
                            {
                                lstr_BA = "AnzahlMesswerte";
                            }
                            else if (name == "AdressInfoSymbol")
                            {
                                lstr_BA = "Symbol";
                            }
                            else if (name == "AdressInfoSymbolX")
                            {
                                lstr_BA = "XPosition";
                            }
                            else if (name == "AdressInfoSymbolY")
                            {
                                lstr_BA = "YPosition";
                            }
                            else if (name == "AdressInfoSymbolWidth")
                            {
                                lstr_BA = "Breite";
                            }
                            else if (name == "AdressInfoSymbolHeight")
                            {
                                lstr_BA = "Höhe";
                            }

                            // This block is skipped when the descriptor name was not one of the
                            // mapped ones.
                            if (lstr_BA != null && lstr_BA != string.Empty)
                            {
                                // With several fields selected, context.Instance is an array of
                                // wrappers, and each wrapped Feld gets its own new PVADR with the
                                // same values.
                                if (Microsoft.VisualBasic.Information.IsArray(context.Instance))
                                {
                                    ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper[] pdw;
                                    pdw = (ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper[])context.Instance;
                                    int li_Last = pdw.Length - 1;

                                    for (int i = 0; i <= li_Last; i++)
                                    {
                                        // The cast to Feld throws if the wrapped object is
                                        // anything else, and the outer catch logs that.
                                        Feld feld = (Feld)pdw[i].Unwrap;
                                        System.Reflection.PropertyInfo[] pi;
                                        // getTypeProperties supplies the property list scanned for
                                        // the target name; a null result skips this Feld.
                                        pi = Feld.getTypeProperties(feld);
                                        if (pi != null)
                                        {
                                            foreach (System.Reflection.PropertyInfo p in pi)
                                            {
                                                if (p.Name == lstr_BA)
                                                {
                                                    object adr = p.GetValue(feld, null);
                                                    // The property is replaced only when its current
                                                    // value is a PVADR; either way, the scan stops at
                                                    // the first property with the target name.
                                                    if (adr is PVADR)
                                                    {
                                                        p.SetValue(feld, new PVADR(li_V, li_S, li_B, li_Bittype, 0), null);
                                                    }
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    Feld feld;
                                    // With a single selection, context.Instance is cast directly
                                    // to one wrapper, so any other instance type throws into the
                                    // catch below.
                                    feld = (Feld)((ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper)context.Instance).Unwrap;

                                    System.Reflection.PropertyInfo[] pi;
                                    pi = Feld.getTypeProperties(feld);
                                    if (pi != null)
                                    {
                                        foreach (System.Reflection.PropertyInfo p in pi)
                                        {
                                            if (p.Name == lstr_BA)
                                            {
                                                object adr = p.GetValue(feld, null);
                                                if (adr is PVADR)
                                                {
                                                    p.SetValue(feld, new PVADR(li_V, li_S, li_B, li_Bittype, 0), null);
                                                }
                                                break;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Neither a global name nor a bit name matched, so nothing is written.
                            return null;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception is logged as text and not rethrown; the method then returns null,
                // as on every other path.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            // The grid gets no converted value back from here; the only result is the PVADR
            // written above.
            return null;
        }
    }


    /// <summary>
    /// Converts InputMethod values to the texts behind the GlobalFile.Language keys
    /// "*InputMethod_..." and back, so the grid shows them through the language lookup.
    /// </summary>
    public class AnalogEingabeConverter : System.ComponentModel.TypeConverter
    {
        public AnalogEingabeConverter() : base()
        {
        }

        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Returning true makes the grid offer the list built in GetStandardValues.
            return true;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string))
            {
                // Each member maps to one language key, and the texts are fetched on each call
                // rather than kept here.
                if (value is InputMethod)
                {
                    switch ((InputMethod)value)
                    {
                        case InputMethod.NoInput:
                            return GlobalFile.Language.GetString("*InputMethod_NoInput");

                        case InputMethod.Dialog:
                            return GlobalFile.Language.GetString("*InputMethod_Dialog");

                        case InputMethod.Slider_Rectangle_AutoHide:
                            return GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_AutoHide");

                        case InputMethod.Slider_Rectangle_AlwaysVisible:
                            return GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_AlwaysVisible");

                        case InputMethod.Slider_Triangle_AutoHide:
                            return GlobalFile.Language.GetString("*InputMethod_Slider_Triangle_AutoHide");

                        case InputMethod.Slider_Triangle_AlwaysVisible:
                            return GlobalFile.Language.GetString("*InputMethod_Slider_Triangle_AlwaysVisible");

                        case InputMethod.Slider_Square_AutoHide:
                            return GlobalFile.Language.GetString("*InputMethod_Slider_Square_AutoHide");

                        case InputMethod.Slider_Square_AlwaysVisible:
                            return GlobalFile.Language.GetString("*InputMethod_Slider_Square_AlwaysVisible");

                        case InputMethod.Slider_Rectangle_ONLY:
                            return GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_Only");

                        case InputMethod.Slider_Triangle_ONLY:
                            return GlobalFile.Language.GetString("*InputMethod_Slider_Triangle_Only");

                        case InputMethod.Slider_Square_ONLY:
                            return GlobalFile.Language.GetString("*InputMethod_Slider_Square_Only");

                        // A value outside the eleven listed members shows a message box and then
                        // reaches the base conversion at the end.
                        default:
                            Microsoft.VisualBasic.Interaction.MsgBox("1");
                            break;
                    }
                }
                else if (value is string)
                {
                    // Text that is already a string is returned unchanged.
                    return value;
                }
            }
            else if (destinationType == typeof(InputMethod))
            {
                if (value is InputMethod)
                {
                    return value;
                }
                else if (value is string)
                {
                    string sValue = (string)value;

                    // Each case fetches its localised text and compares it exactly and
                    // case-sensitively with the input; the first equal text wins.
                    switch (sValue)
                    {
                        case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_NoInput"):
                            return InputMethod.NoInput;

                        case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Dialog"):
                            return InputMethod.Dialog;

                        case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_AutoHide"):
                            return InputMethod.Slider_Rectangle_AutoHide;

                        case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_AlwaysVisible"):
                            return InputMethod.Slider_Rectangle_AlwaysVisible;

                        case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_Only"):
                            return InputMethod.Slider_Rectangle_ONLY;

                        case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Triangle_AutoHide"):
                            return InputMethod.Slider_Triangle_AutoHide;

                        case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Triangle_AlwaysVisible"):
                            return InputMethod.Slider_Triangle_AlwaysVisible;

                        case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Triangle_Only"):
                            return InputMethod.Slider_Triangle_ONLY;

                        case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Square_AutoHide"):
                            return InputMethod.Slider_Square_AutoHide;

                        case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Square_AlwaysVisible"):
                            return InputMethod.Slider_Square_AlwaysVisible;

                        case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Square_Only"):
                            return InputMethod.Slider_Square_ONLY;

                        // When no text matches, the base ConvertTo runs, and it throws
                        // NotSupportedException for a target other than string.
                        default:
                            break;
                    }
                }
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override bool CanConvertTo(System.ComponentModel.ITypeDescriptorContext context, Type destinationType)
        {
            // Declaring InputMethod as a target lets callers reach the string-to-InputMethod
            // branch of ConvertTo.
            if (destinationType == typeof(InputMethod))
            {
                return true;
            }
            return base.CanConvertTo(context, destinationType);
        }

        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType)
        {
            if (sourceType == typeof(string))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if (value is string)
            {
                string sValue = (string)value;

                // This uses the same mapping as the InputMethod branch of ConvertTo; text chosen
                // or typed in the grid arrives here.
                switch (sValue)
                {
                    case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_NoInput"):
                        return InputMethod.NoInput;

                    case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Dialog"):
                        return InputMethod.Dialog;

                    case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_AutoHide"):
                        return InputMethod.Slider_Rectangle_AutoHide;

                    case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_AlwaysVisible"):
                        return InputMethod.Slider_Rectangle_AlwaysVisible;

                    case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_Only"):
                        return InputMethod.Slider_Rectangle_ONLY;

                    case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Triangle_AutoHide"):
                        return InputMethod.Slider_Triangle_AutoHide;

                    case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Triangle_AlwaysVisible"):
                        return InputMethod.Slider_Triangle_AlwaysVisible;

                    case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Triangle_Only"):
                        return InputMethod.Slider_Triangle_ONLY;

                    case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Square_AutoHide"):
                        return InputMethod.Slider_Square_AutoHide;

                    case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Square_AlwaysVisible"):
                        return InputMethod.Slider_Square_AlwaysVisible;

                    case string _ when sValue == GlobalFile.Language.GetString("*InputMethod_Slider_Square_Only"):
                        return InputMethod.Slider_Square_ONLY;

                    // Unmatched text goes to the base ConvertFrom, which does not convert strings
                    // and throws NotSupportedException.
                    default:
                        break;
                }
            }
            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // There are eleven entries, one per member: NoInput, Dialog, the AutoHide and
            // AlwaysVisible pairs for rectangle, triangle and square, then the three Only
            // variants. They must equal the texts ConvertFrom compares against.
            string[] stdValues = new string[] {
                GlobalFile.Language.GetString("*InputMethod_NoInput"),
                GlobalFile.Language.GetString("*InputMethod_Dialog"),
                GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_AutoHide"),
                GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_AlwaysVisible"),
                GlobalFile.Language.GetString("*InputMethod_Slider_Triangle_AutoHide"),
                GlobalFile.Language.GetString("*InputMethod_Slider_Triangle_AlwaysVisible"),
                GlobalFile.Language.GetString("*InputMethod_Slider_Square_AutoHide"),
                GlobalFile.Language.GetString("*InputMethod_Slider_Square_AlwaysVisible"),
                GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_Only"),
                GlobalFile.Language.GetString("*InputMethod_Slider_Triangle_Only"),
                GlobalFile.Language.GetString("*InputMethod_Slider_Square_Only")
            };
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(stdValues);
        }
    }
}
