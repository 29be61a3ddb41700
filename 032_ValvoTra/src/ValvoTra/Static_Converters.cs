/*
 * Supplies the PropertyGrid type converters that turn stored integer or enum settings into
 * localized drop-down labels and back. Most converters fetch their labels from
 * GlobalFile.Language.GetString. Each converter lists its labels in GetStandardValues, renders a
 * stored value in ConvertTo and maps the chosen text back in ConvertFrom. Most do the reverse
 * mapping by comparing the text with the same label strings, so a label only round-trips while the
 * active language returns the same text for both calls. LayerConverter also reads layer names from
 * GlobalFile.Layers, and Zeitschaltuhr_Offset_Converter embeds the numeric address in its label so
 * it can parse the number back. No converter keeps state of its own between calls.
 */
using System;
using System.ComponentModel;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
    #region "converters"

    /// <summary>
    /// Presents a timer address as a localized day label with the address appended, for the 15
    /// addresses 440 to 1840 in steps of 100, plus a plain "0" entry.
    /// </summary>
    public class Zeitschaltuhr_Offset_Converter : System.ComponentModel.TypeConverter
    {

        /// <summary>
        /// GetStandardValuesExclusive is not overridden, so the base class reports the list as
        /// non-exclusive and a typed value other than the listed ones still reaches ConvertFrom.
        /// </summary>
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
        {
            // Only boxed int values are formatted here; other value types and other target types
            // take the base path at the end.
            if (destinationType == typeof(string) && value is int)
            {
                int Adresse = Conversions.ToInteger(value);
                Feld_TimeLine SelField = (Feld_TimeLine)ValvoTra.My.MyProject.Forms.frmProperties.PropertyGrid.SelectedObject;
                // Listed addresses map to day numbers by (Adresse - 440) / 100 + 1, e.g. 640 gives
                // 200 / 100 + 1 = 3, so the key is *timer_clock_day3 and the text ends in "
                // [INDEX=640]", the suffix ConvertFrom parses.
                switch (Adresse)
                {
                    case 440:
                    case 540:
                    case 640:
                    case 740:
                    case 840:
                    case 940:
                    case 1040:
                    case 1140:
                    case 1240:
                    case 1340:
                    case 1440:
                    case 1540:
                    case 1640:
                    case 1740:
                    case 1840:
                        return GlobalFile.Language.GetString("*timer_clock_day" + (((Adresse - 440) / 100) + 1)) + " [INDEX=" + Adresse + "]";

                    // Any other integer, including 0 and addresses off the 100 grid such as 450,
                    // is shown as its bare number.
                    default:
                        return Adresse.ToString();
                }
            }
            // Non-integer values or non-string targets are left to the base converter.
            return base.ConvertTo(context, culture, value, destinationType);
        }
        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Type sourceType)
        {

            // Accepting strings is what lets the grid hand the chosen or typed text to
            // ConvertFrom.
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

                Feld_TimeLine SelField = (Feld_TimeLine)ValvoTra.My.MyProject.Forms.frmProperties.PropertyGrid.SelectedObject;
                object SelObj = ValvoTra.My.MyProject.Forms.frmProperties.PropertyGrid.SelectedObject;
                SelField = (Feld_TimeLine)SelObj;
                // InStr returns the 1-based position of the marker in the lowercased text, or 0
                // when it is absent; lowercasing lets both the "INDEX=" written by ConvertTo and a
                // lowercase typed marker match.
                int INDEX = Strings.InStr(1, value.ToString().ToLower(), "index=", Microsoft.VisualBasic.CompareMethod.Binary);
                if (INDEX > 0)
                {

                    // For "X [INDEX=640]" (13 characters) the marker starts at 4, so Right keeps
                    // 13 - 4 - 5 = 4 characters, "640]", and Left drops the last one, leaving
                    // "640"; this relies on exactly one character, the bracket, following the
                    // number.
                    string STR = Strings.Right(value.ToString(), value.ToString().Length - INDEX - 5);
                    STR = Strings.Left(STR, STR.Length - 1);
                    return Conversions.ToInteger(STR);
                }
                // Without the marker the text must be a plain number, as for the "0" entry; other
                // text makes Conversions.ToInteger throw.
                return Conversions.ToInteger(value);
            }
            return base.ConvertFrom(context, culture, value);
        }
        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // The loop runs i = 0 to 14 and uses the inverse of ConvertTo's formula, i * 100 +
            // 440, so i = 2 lists day 3 at address 640 and the label matches what ConvertTo would
            // show.
            string[] Adressen = new string[16];
            Int32 i = 0;
            do
            {
                Adressen[i] = GlobalFile.Language.GetString("*timer_clock_day" + (i + 1)) + " [INDEX=" + (i * 100 + 440) + "]";
                i += 1;
            } while (i <= 14);
            // The last slot has no INDEX marker, so ConvertFrom reads it as the plain number 0,
            // and ConvertTo displays 0 the same bare way.
            Adressen[15] = "0";
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(Adressen);
        }
    }

    /// <summary>
    /// Maps a legend mode stored as 0 to 4 to one of five localized labels and back.
    /// </summary>
    public class Timeline_Legend_Converter : System.ComponentModel.TypeConverter
    {

        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
        {
            if (destinationType == typeof(string) && value is int)
            {
                int Selected = Conversions.ToInteger(value);
                Feld_Dezimal SelField = (Feld_Dezimal)ValvoTra.My.MyProject.Forms.frmProperties.PropertyGrid.SelectedObject;
                // Integers outside 0 to 4 match no case and fall through to the base converter's
                // output.
                switch (Selected)
                {
                    case 0:
                        return GlobalFile.Language.GetString("*Legend_timeline_No");
                    case 1:
                        return GlobalFile.Language.GetString("*Legend_timeline_hour");
                    case 2:
                        return GlobalFile.Language.GetString("*Legend_timeline_circuit");
                    case 3:
                        return GlobalFile.Language.GetString("*Legend_timeline_text");
                    case 4:
                        return GlobalFile.Language.GetString("*Legend_timeline_circuit_text");
                }
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }
        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Type sourceType)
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

                Feld_Dezimal SelField = (Feld_Dezimal)ValvoTra.My.MyProject.Forms.frmProperties.PropertyGrid.SelectedObject;
                string STR = value.ToString();
                // Each comparison fetches the label again and compares with ==, so the text must
                // equal the current language's string exactly, case included.
                if (STR == GlobalFile.Language.GetString("*Legend_timeline_No"))
                {
                    return 0;
                }
                else if (STR == GlobalFile.Language.GetString("*Legend_timeline_hour"))
                {
                    return 1;
                }
                else if (STR == GlobalFile.Language.GetString("*Legend_timeline_circuit"))
                {
                    return 2;
                }
                else if (STR == GlobalFile.Language.GetString("*Legend_timeline_text"))
                {
                    return 3;
                }
                else if (STR == GlobalFile.Language.GetString("*Legend_timeline_circuit_text"))
                {
                    return 4;
                }
                else
                {
                    // Unrecognised text is returned as the same string, not as an integer.
                    return value;
                }
            }
            return base.ConvertFrom(context, culture, value);
        }
        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Array positions equal the numeric codes, so the entry at position n converts back to
            // n.
            string[] Adressen = new string[5];

            Adressen[0] = GlobalFile.Language.GetString("*Legend_timeline_No");
            Adressen[1] = GlobalFile.Language.GetString("*Legend_timeline_hour");
            Adressen[2] = GlobalFile.Language.GetString("*Legend_timeline_circuit");
            Adressen[3] = GlobalFile.Language.GetString("*Legend_timeline_text");
            Adressen[4] = GlobalFile.Language.GetString("*Legend_timeline_circuit_text");

            return new System.ComponentModel.TypeConverter.StandardValuesCollection(Adressen);
        }
    }

    /// <summary>
    /// Converts between the InputMethodTimeLine setting and four localized input-method labels,
    /// with the label-to-enum mapping available through both ConvertTo and ConvertFrom.
    /// </summary>
    public class TimelineEingabeConverter : System.ComponentModel.TypeConverter
    {
        public TimelineEingabeConverter()
        {
        }

        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string))
            {
                // For display the value is compared against InputMethod members;
                // Slider_Rectangle_AutoHide gets the "without icon" label and
                // Slider_Rectangle_AlwaysVisible the "with icon" label.
                if (value is InputMethodTimeLine)
                {
                    switch ((InputMethod)value)
                    {
                        case var @case when @case == InputMethod.NoInput:
                            return GlobalFile.Language.GetString("*InputMethod_NoInput");
                        case var case1 when case1 == InputMethod.Dialog:
                            return GlobalFile.Language.GetString("*InputMethod_Dialog");
                        case var case2 when case2 == InputMethod.Slider_Rectangle_AutoHide:
                            return GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_without_icon");
                        case var case3 when case3 == InputMethod.Slider_Rectangle_AlwaysVisible:
                            return GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_with_icon");
                    }
                }
                else if (value is string)
                {
                    // A string already in label form passes through unchanged.
                    return value;
                }
            }
            else if (destinationType == typeof(InputMethodTimeLine))
            {
                // When the target is the enum type itself, an enum value is returned as is and a
                // label string is matched against the same four labels.
                if (value is InputMethodTimeLine)
                {
                    return value;
                }
                else if (value is string)
                {
                    string str = (string)value;
                    switch (str)
                    {
                        case var case4 when case4 == GlobalFile.Language.GetString("*InputMethod_NoInput"):
                            {
                                return InputMethodTimeLine.NoInput;
                            }

                        case var case5 when case5 == GlobalFile.Language.GetString("*InputMethod_Dialog"):
                            {
                                return InputMethodTimeLine.Dialog;
                            }

                        case var case6 when case6 == GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_without_icon"):
                            {
                                // The "without icon" label yields Slider_without_icon and the
                                // "with icon" label Slider_with_icon, pairing with the display
                                // mapping above.
                                return InputMethodTimeLine.Slider_without_icon;
                            }

                        case var case7 when case7 == GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_with_icon"):
                            {
                                return InputMethodTimeLine.Slider_with_icon;
                            }
                    }
                }
            }
            // Values that match none of the cases, an unmatched label included, reach the base
            // converter.
            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override bool CanConvertTo(System.ComponentModel.ITypeDescriptorContext context, Type destinationType)
        {
            // Reports InputMethod as a supported target; every other target type is answered by
            // the base class, which still accepts string.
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
                string str = (string)value;
                // Same label-to-enum table as the InputMethodTimeLine branch of ConvertTo; text
                // that matches no label falls to the base class, which raises an error instead of
                // returning a value.
                switch (str)
                {
                    case var case8 when case8 == GlobalFile.Language.GetString("*InputMethod_NoInput"):
                        {
                            return InputMethodTimeLine.NoInput;
                        }

                    case var case9 when case9 == GlobalFile.Language.GetString("*InputMethod_Dialog"):
                        {
                            return InputMethodTimeLine.Dialog;
                        }

                    case var case10 when case10 == GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_without_icon"):
                        {
                            return InputMethodTimeLine.Slider_without_icon;
                        }

                    case var case11 when case11 == GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_with_icon"):
                        {
                            return InputMethodTimeLine.Slider_with_icon;
                        }
                }
            }
            return base.ConvertFrom(context, culture, value);
        }
        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Label order follows the enum mapping used by ConvertFrom: no input, dialog, slider
            // without icon, slider with icon.
            string[] Data = new string[4];
            Data[0] = GlobalFile.Language.GetString("*InputMethod_NoInput");
            Data[1] = GlobalFile.Language.GetString("*InputMethod_Dialog");
            Data[2] = GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_without_icon");
            Data[3] = GlobalFile.Language.GetString("*InputMethod_Slider_Rectangle_with_icon");
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(Data);
        }
    }

    /// <summary>
    /// Collapses a display-mode integer to two choices: 0 shows the text label and any positive
    /// value the symbol label.
    /// </summary>
    public class AnzeigeConverter : System.ComponentModel.TypeConverter
    {
        public AnzeigeConverter()
        {
        }

        // Calls to GetStandardValuesSupported return True
        // to indicate that the UI 
        // should display a drop down when the control takes focus.
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {

            return true;

        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
        {
            if (destinationType == typeof(string) && value is int)
            {
                int anzeige = Conversions.ToInteger(value);
                switch (anzeige)
                {
                    case 0:
                        return GlobalFile.Language.GetString("*AnzeigeText");
                    // Any positive value shows the symbol label, so 1 and 7 display alike;
                    // negative values fall through to the base converter.
                    case var @case when @case > 0:
                        return GlobalFile.Language.GetString("*AnzeigeSymbol");
                }
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }
        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Type sourceType)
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
                string str = value.ToString();
                if (str == GlobalFile.Language.GetString("*AnzeigeText"))
                {
                    return 0;
                }
                if (str == GlobalFile.Language.GetString("*AnzeigeSymbol"))
                {
                    // The symbol label always converts back to 1, so a stored value above 1
                    // becomes 1 when the user picks that label again.
                    return 1;
                }
                // Other text comes back as the unchanged string.
                return value;
            }
            return base.ConvertFrom(context, culture, value);
        }
        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            string[] data = new string[2];
            data[0] = GlobalFile.Language.GetString("*AnzeigeText");
            data[1] = GlobalFile.Language.GetString("*AnzeigeSymbol");
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(data);
        }
    }

    /// <summary>
    /// Maps function codes 0 to 2 to three localized labels and back.
    /// </summary>
    public class FunktionConverter : System.ComponentModel.TypeConverter
    {
        public FunktionConverter()
        {
        }
        // Calls to GetStandardValuesSupported return True
        // to indicate that the UI 
        // should display a drop down when the control takes focus.
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {

            return true;

        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
        {
            if (destinationType == typeof(string) && value is int)
            {
                int Index = Conversions.ToInteger(value);

                // Codes other than 0, 1 and 2 are left to the base converter.
                switch (Index)
                {
                    case 0:
                        return GlobalFile.Language.GetString("*GWmitGrenz");
                    case 1:
                        return GlobalFile.Language.GetString("*MaxWertÄnderung");
                    case 2:
                        return GlobalFile.Language.GetString("*GWohneGrenz");
                }

            }
            return base.ConvertTo(context, culture, value, destinationType);
        }
        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Type sourceType)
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
                string str = value.ToString();
                if (str == GlobalFile.Language.GetString("*GWmitGrenz"))
                {
                    return 0;
                }
                else if (str == GlobalFile.Language.GetString("*MaxWertÄnderung"))
                {
                    return 1;
                }
                else if (str == GlobalFile.Language.GetString("*GWohneGrenz"))
                {
                    return 2;
                }
                else
                {
                    // Unmatched text is returned unchanged as a string.
                    return value;
                }



            }
            return base.ConvertFrom(context, culture, value);
        }
        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // The drop-down lists code 2 first, then 0 and 1; ConvertFrom works by label text, so
            // this order does not change which code is stored.
            string[] data = new string[3];
            data[0] = GlobalFile.Language.GetString("*GWohneGrenz");
            data[1] = GlobalFile.Language.GetString("*GWmitGrenz");
            data[2] = GlobalFile.Language.GetString("*MaxWertÄnderung");
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(data);
        }
    }

    /// <summary>
    /// Maps display-type codes 0 to 5 to six localized labels and back.
    /// </summary>
    public class AnzeigeTypConverter : System.ComponentModel.TypeConverter
    {
        public AnzeigeTypConverter()
        {
        }
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {

            return true;

        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
        {
            if (destinationType == typeof(string) && value is int)
            {
                int Selected = Conversions.ToInteger(value);
                // Codes outside 0 to 5 fall through to the base converter.
                switch (Selected)
                {
                    case 0:
                        return GlobalFile.Language.GetString("*Mitte360");
                    case 1:
                        return GlobalFile.Language.GetString("*UL90");
                    case 2:
                        return GlobalFile.Language.GetString("*UR90");
                    case 3:
                        return GlobalFile.Language.GetString("*UM180");
                    case 4:
                        return GlobalFile.Language.GetString("*OM180");
                    case 5:
                        return GlobalFile.Language.GetString("*LM180");
                }

            }
            return base.ConvertTo(context, culture, value, destinationType);
        }
        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Type sourceType)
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
                string SelectedValue = Conversions.ToString(value);
                switch (SelectedValue)
                {
                    case var @case when @case == GlobalFile.Language.GetString("*Mitte360"):
                        {
                            return 0;
                        }

                    case var case1 when case1 == GlobalFile.Language.GetString("*UL90"):
                        {
                            return 1;
                        }

                    case var case2 when case2 == GlobalFile.Language.GetString("*UR90"):
                        {
                            return 2;
                        }

                    case var case3 when case3 == GlobalFile.Language.GetString("*UM180"):
                        {
                            return 3;
                        }

                    case var case4 when case4 == GlobalFile.Language.GetString("*OM180"):
                        {
                            return 4;
                        }

                    case var case5 when case5 == GlobalFile.Language.GetString("*LM180"):
                        {
                            return 5;
                        }

                    // Text that matches no label yields -1, rather than the original string or an
                    // exception.
                    default:
                        {
                            return -1;
                        }
                }
            }
            return base.ConvertFrom(context, culture, value);
        }
        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Array positions equal the codes ConvertFrom returns for each label.
            string[] Systems = new string[6];
            Systems[0] = GlobalFile.Language.GetString("*Mitte360");
            Systems[1] = GlobalFile.Language.GetString("*UL90");
            Systems[2] = GlobalFile.Language.GetString("*UR90");
            Systems[3] = GlobalFile.Language.GetString("*UM180");
            Systems[4] = GlobalFile.Language.GetString("*OM180");
            Systems[5] = GlobalFile.Language.GetString("*LM180");
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(Systems);
        }
    }

    /// <summary>
    /// Shows layer numbers 1 to 15 with their names from GlobalFile.Layers and 0 as the global
    /// layer, then reads the number back from the leading digits.
    /// </summary>
    public class LayerConverter : System.ComponentModel.TypeConverter
    {
        public LayerConverter()
        {
        }
        // Calls to GetStandardValuesSupported return True
        // to indicate that the UI 
        // should display a drop down when the control takes focus.
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {

            return true;

        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
        {
            if (destinationType == typeof(string) && value is int)
            {

                string ComboItem = value.ToString();
                int LayerIndex;
                // Parsing the int's own text always succeeds, so every integer reaches the branch
                // below.
                if (int.TryParse(value.ToString(), out LayerIndex))
                {
                    // Layer n is read from GlobalFile.Layers[n - 1], so n must not exceed that
                    // collection's size; e.g. 3 with Layers[2].LayerName "Top" becomes "3 - Top",
                    // while an empty name leaves just "3".
                    if (LayerIndex > 0
                                    && GlobalFile.Layers[LayerIndex - 1].LayerName != string.Empty)
                    {
                        ComboItem += " - " + GlobalFile.Layers[LayerIndex - 1].LayerName;
                    }
                    else if (LayerIndex == 0)
                    {
                        // Zero is replaced by the global-layer label; negative numbers keep their
                        // bare text.
                        ComboItem = GlobalFile.Language.GetString("*Layer_Global");
                    }
                    return ComboItem;
                }
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }
        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Type sourceType)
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
                string ComboItem;
                ComboItem = value.ToString();
                if (ComboItem == GlobalFile.Language.GetString("*Layer_Global"))
                {
                    return 0;
                }
                else
                {
                    // Only the part before the first '-' is read, and Val stops at the first
                    // character that is not part of a number, so "3 - Top" gives 3, any '-' inside
                    // the name is ignored and a bare "7" gives 7.
                    string[] ComboSplit = value.ToString().Split('-');
                    return (int)Math.Round(Conversion.Val(ComboSplit[0]));
                }
            }
            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Slot 0 holds the global label and slots 1 to 15 hold layers 1 to 15 from
            // GlobalFile.Layers[0] to [14], so that collection needs at least 15 entries; entries
            // use the same "n - name" format as ConvertTo.
            string[] Layers = new string[16];
            Layers[0] = GlobalFile.Language.GetString("*Layer_Global");
            Int32 i = 1;
            do
            {
                if (GlobalFile.Layers[checked(i - 1)].LayerName != string.Empty)
                {
                    Layers[i] = (i + " - " + GlobalFile.Layers[checked(i - 1)].LayerName);
                }
                else
                {
                    Layers[i] = (i.ToString());
                }
                i += 1;
            } while (i <= 15);
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(Layers);
        }
    }

    /// <summary>
    /// Maps text alignment codes 0 left, 1 centred and 2 right to localized labels.
    /// </summary>
    public class AusrichtungConverter : System.ComponentModel.TypeConverter
    {
        public AusrichtungConverter()
        {
        }
        // Calls to GetStandardValuesSupported return True
        // to indicate that the UI 
        // should display a drop down when the control takes focus.
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {

            return true;

        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
        {
            if (destinationType == typeof(string) && value is int)
            {
                int ausrichtung = Conversions.ToInteger(value);
                switch (ausrichtung)
                {
                    case 0:
                        return GlobalFile.Language.GetString("*LinksBündig");
                    case 1:
                        return GlobalFile.Language.GetString("*Mittig");
                    case 2:
                        return GlobalFile.Language.GetString("*RechtsBündig");
                    // Any other code displays as left-aligned, matching ConvertFrom's fallback to
                    // 0.
                    default:
                        return GlobalFile.Language.GetString("*LinksBündig");
                }

            }
            return base.ConvertTo(context, culture, value, destinationType);
        }
        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Type sourceType)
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
                string str = Conversions.ToString(value);
                // The case guards are tried top to bottom, so if two labels translated to the same
                // text the first case would win.
                switch (str)
                {
                    case var @case when @case == GlobalFile.Language.GetString("*LinksBündig"):
                        {
                            return 0;
                        }

                    case var case1 when case1 == GlobalFile.Language.GetString("*Mittig"):
                        {
                            return 1;
                        }

                    case var case2 when case2 == GlobalFile.Language.GetString("*RechtsBündig"):
                        {
                            return 2;
                        }

                    // Unmatched text becomes 0, so an unknown entry always ends up as left
                    // alignment.
                    default:
                        {
                            return 0;
                        }
                }
            }
            return base.ConvertFrom(context, culture, value);
        }
        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            string[] data = new string[3];
            data[0] = GlobalFile.Language.GetString("*LinksBündig");
            data[1] = GlobalFile.Language.GetString("*Mittig");
            data[2] = GlobalFile.Language.GetString("*RechtsBündig");
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(data);
        }
    }

    /// <summary>
    /// Uses the same three alignment labels as AusrichtungConverter but a different numbering: 0
    /// centred, 1 left, 2 right.
    /// </summary>
    public class TasterAusrichtungConverter : System.ComponentModel.TypeConverter
    {
        public TasterAusrichtungConverter()
        {
        }
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {

            return true;

        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
        {
            if (destinationType == typeof(string) && value is int)
            {
                int AL = Conversions.ToInteger(value);
                switch (AL)
                {
                    case 0:
                        return GlobalFile.Language.GetString("*Mittig");
                    case 1:
                        return GlobalFile.Language.GetString("*LinksBündig");
                    case 2:
                        return GlobalFile.Language.GetString("*RechtsBündig");
                    // Unknown codes display as centred, which is what 0 stands for in this class.
                    default:
                        return GlobalFile.Language.GetString("*Mittig");
                }

            }
            return base.ConvertTo(context, culture, value, destinationType);
        }
        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Type sourceType)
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
                string str = Conversions.ToString(value);
                // Labels map to this class's own codes, so the same label gives a different
                // integer than in AusrichtungConverter, e.g. the left label yields 1 here and 0
                // there.
                switch (str)
                {
                    case var @case when @case == GlobalFile.Language.GetString("*LinksBündig"):
                        {
                            return 1;
                        }

                    case var case1 when case1 == GlobalFile.Language.GetString("*Mittig"):
                        {
                            return 0;
                        }

                    case var case2 when case2 == GlobalFile.Language.GetString("*RechtsBündig"):
                        {
                            return 2;
                        }

                    // Unmatched text becomes 0, which here means centred.
                    default:
                        {
                            return 0;
                        }
                }
            }
            return base.ConvertFrom(context, culture, value);
        }
        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // The drop-down shows left, centred, right, which is the numeric order 1, 0, 2;
            // conversion goes by label text, so the order only affects display.
            string[] data = new string[3];
            data[0] = GlobalFile.Language.GetString("*LinksBündig");
            data[1] = GlobalFile.Language.GetString("*Mittig");
            data[2] = GlobalFile.Language.GetString("*RechtsBündig");
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(data);
        }
    }

    #endregion
}
