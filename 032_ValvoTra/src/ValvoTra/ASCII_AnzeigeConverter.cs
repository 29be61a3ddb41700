/*
 * Converts a stored integer from 0 to 33 to a localized display text and back, for a property that
 * a property grid shows with a drop-down list. GetStandardValues supplies the 34 texts for the
 * list. ConvertTo turns the stored number into its text, and ConvertFrom turns a chosen or typed
 * text back into the number. All three build their texts from the same GlobalFile.Language lookups
 * at call time, so a text maps back only while the language that produced it is still current. The
 * numbers 0 and 1 have their own text keys, and 2 to 17 and 18 to 33 are two runs of sixteen
 * numbered segment texts.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Data;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    #region "Wert-Konverter für die Eigenschaftengrids..."
    /// <summary>
    /// Type converter for a property grid. Its texts come from the keys "*normal", "*verdeckt",
    /// "*RezeptSegment" and "*ProtokollSegment"; the last two are followed by a space and a number
    /// from 1 to 16.
    /// </summary>
    public class ASCII_AnzeigeConverter : System.ComponentModel.TypeConverter
    {
        public ASCII_AnzeigeConverter() : base()
        {
        }
        // Overrides the GetStandardValuesSupported method of TypeConverter.
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            // Returning true makes the grid offer the list from GetStandardValues as a drop-down
            // for this property.
            return true;
        }
        // Overrides the ConvertTo method of TypeConverter.
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            // Only an int headed for a string is translated here. Both tests must hold, and any
            // other pair of value and target type goes to the base converter at the end.
            if (destinationType == typeof(string) & value is int)
            {
                // Each case returns at once, so a number from 0 to 33 never reaches the base call.
                // Any other int, for example 34 or -1, drops out of the switch and is handled by
                // the base converter.
                switch (Conversions.ToInteger(value))
                {
                    // 0 and 1 use their own text keys and get no number suffix.
                    case 0:
                        {
                            // The text is looked up on every call, so after the language changes
                            // the grid shows the new text the next time it asks for it.
                            return GlobalFile.Language.GetString("*normal");
                        }
                    case 1:
                        {
                            return GlobalFile.Language.GetString("*verdeckt");
                        }
                    // Values 2 to 17 show the "*RezeptSegment" text followed by a space and value
                    // minus 1. For example, 2 gives segment 1, 4 gives segment 3 and 17 gives
                    // segment 16.
                    case 2:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 1";
                        }
                    case 3:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 2";
                        }
                    case 4:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 3";
                        }
                    case 5:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 4";
                        }
                    case 6:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 5";
                        }
                    case 7:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 6";
                        }
                    case 8:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 7";
                        }
                    case 9:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 8";
                        }
                    case 10:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 9";
                        }
                    case 11:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 10";
                        }
                    case 12:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 11";
                        }
                    case 13:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 12";
                        }
                    case 14:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 13";
                        }
                    case 15:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 14";
                        }
                    case 16:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 15";
                        }
                    case 17:
                        {
                            return GlobalFile.Language.GetString("*RezeptSegment") + " 16";
                        }
                    // Values 18 to 33 show the "*ProtokollSegment" text followed by a space and
                    // value minus 17. For example, 18 gives segment 1, 20 gives segment 3 and 33
                    // gives segment 16.
                    case 18:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 1";
                        }
                    case 19:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 2";
                        }
                    case 20:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 3";
                        }
                    case 21:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 4";
                        }
                    case 22:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 5";
                        }
                    case 23:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 6";
                        }
                    case 24:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 7";
                        }
                    case 25:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 8";
                        }
                    case 26:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 9";
                        }
                    case 27:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 10";
                        }
                    case 28:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 11";
                        }
                    case 29:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 12";
                        }
                    case 30:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 13";
                        }
                    case 31:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 14";
                        }
                    case 32:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 15";
                        }
                    case 33:
                        {
                            return GlobalFile.Language.GetString("*ProtokollSegment") + " 16";
                        }
                }
            }
            // Reached for non-int values, for target types other than string, and for ints outside
            // 0 to 33. The base TypeConverter then does its default conversion, which for a string
            // target is the value's ToString.
            return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
        }
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            // Accepting strings lets the grid pass back the text picked from the drop-down or
            // typed by the user.
            if (sourceType == typeof(string))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            // Only strings are translated back here; any other source value goes to the base
            // converter.
            if (value is string)
            {
                string s = Conversions.ToString(value);
                string localS = s;
                // Operators.CompareString with false does a binary comparison, so matching is
                // case-sensitive. The input must equal the localized text exactly, including the
                // single space before any number. The checks run in the order of the numbers and
                // the first match returns.
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*normal"), false) == 0)
                {
                    return 0;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*verdeckt"), false) == 0)
                {
                    return 1;
                }
                // This is the inverse of the ConvertTo cases: the "*RezeptSegment" text plus " 1"
                // maps to 2, and so on up to " 16", which maps to 17.
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 1", false) == 0)
                {
                    return 2;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 2", false) == 0)
                {
                    return 3;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 3", false) == 0)
                {
                    return 4;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 4", false) == 0)
                {
                    return 5;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 5", false) == 0)
                {
                    return 6;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 6", false) == 0)
                {
                    return 7;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 7", false) == 0)
                {
                    return 8;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 8", false) == 0)
                {
                    return 9;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 9", false) == 0)
                {
                    return 10;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 10", false) == 0)
                {
                    return 11;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 11", false) == 0)
                {
                    return 12;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 12", false) == 0)
                {
                    return 13;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 13", false) == 0)
                {
                    return 14;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 14", false) == 0)
                {
                    return 15;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 15", false) == 0)
                {
                    return 16;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RezeptSegment") + " 16", false) == 0)
                {
                    return 17;
                }
                // The "*ProtokollSegment" text plus " n" maps to n plus 17; for example, " 3"
                // gives 20 and " 16" gives 33.
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 1", false) == 0)
                {
                    return 18;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 2", false) == 0)
                {
                    return 19;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 3", false) == 0)
                {
                    return 20;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 4", false) == 0)
                {
                    return 21;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 5", false) == 0)
                {
                    return 22;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 6", false) == 0)
                {
                    return 23;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 7", false) == 0)
                {
                    return 24;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 8", false) == 0)
                {
                    return 25;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 9", false) == 0)
                {
                    return 26;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 10", false) == 0)
                {
                    return 27;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 11", false) == 0)
                {
                    return 28;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 12", false) == 0)
                {
                    return 29;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 13", false) == 0)
                {
                    return 30;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 14", false) == 0)
                {
                    return 31;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 15", false) == 0)
                {
                    return 32;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*ProtokollSegment") + " 16", false) == 0)
                {
                    return 33;
                }
                // A string that matches none of the 34 texts is returned unchanged, as a string
                // and not as an int. An empty string, or a text produced under another language,
                // also ends up here.
                return value;
            }
            // Non-string input is left to the base TypeConverter.
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }
        // Overrides the GetStandardValues method of TypeConverter.
        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // The array index equals the stored number, so the list order matches ConvertTo.
            // Indexes 0 and 1 hold the two single texts, 2 to 17 the first run and 18 to 33 the
            // second; the array length of 34 covers exactly these.
            string[] arr = new string[34];
            arr[0] = GlobalFile.Language.GetString("*normal");
            arr[1] = GlobalFile.Language.GetString("*verdeckt");
            int i;
            // The loop makes sixteen passes, i from 0 to 15 inclusive, filling indexes 2 to 17
            // with segment numbers 1 to 16. For example, i = 0 writes index 2 as segment 1.
            var loopTo = 15;
            for (i = 0; i <= loopTo; i++)
                arr[i + 2] = GlobalFile.Language.GetString("*RezeptSegment") + " " + Conversions.ToString(i + 1);
            var loopTo1 = 15;
            // The second loop fills indexes 18 to 33. For example, i = 2 writes index 20 as the
            // "*ProtokollSegment" text plus " 3", which matches what ConvertTo returns for 20.
            for (i = 0; i <= loopTo1; i++)
                arr[i + 18] = GlobalFile.Language.GetString("*ProtokollSegment") + " " + Conversions.ToString(i + 1);
            // The collection holds strings, so the drop-down shows the texts and hands the chosen
            // one to ConvertFrom.
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(arr);
        }
    }
    #endregion
}
