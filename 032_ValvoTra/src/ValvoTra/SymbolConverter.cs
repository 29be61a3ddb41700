/*
 * Holds two property-grid converters. SymbolConverter shows a symbol number as two parts joined by
 * a backslash, for example 1205 as "12\5". When such a text is entered, it sets the edited
 * object's symbol file through late-bound properties and then returns the number. BooleanConverter
 * shows bool values as the localized "*Yes" and "*No" texts and reads them back. Both look up
 * their texts in GlobalFile.Language at call time.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Drawing.Text;
using System.Globalization;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
    #region "Wert-Konverter für die Eigenschaftengrids..."
    public class SymbolConverter : System.ComponentModel.TypeConverter
    {
        public SymbolConverter() : base()
        {
        }
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            // Returns true for every source type, so any entered value reaches ConvertFrom.
            // ConvertFrom handles backslash texts, ints and other values in separate branches.
            return true;
        }
        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            if (destinationType == typeof(string))
            {
                return true;
            }
            return base.CanConvertTo(context, destinationType);
        }
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) & value is int)
            {
                int i = Conversions.ToInteger(value);
                // Zero and positive numbers are split into two parts; negative numbers get a fixed
                // text instead.
                if (i >= 0)
                {
                    // Integer division and remainder split the number into its hundreds and its
                    // last two digits. For example, 1205 gives 12 and 5, shown as "12\5", and 7
                    // gives "0\7".
                    int nr1 = (Conversions.ToInteger(value) / 100);
                    int nr2 = (Conversions.ToInteger(value) % 100);
                    return Conversions.ToString(nr1) + @"\" + Conversions.ToString(nr2);
                }
                else
                {
                    // Negative numbers show the localized "*frmSymbols_NoSymbol" text.
                    return GlobalFile.Language.GetString("*frmSymbols_NoSymbol");
                }
            }
            return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
        }
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            // The input is turned into a string and split at each backslash. Only a result with
            // exactly two parts is treated as a pair of symbol numbers.
            string[] values = value.ToString().Split('\\');
            // The grid's instance must be a cPropertyDescriptorWrapper, or this cast throws.
            // Unwrap yields the object whose properties are read and set below by name.
            object parent = ((cPropertyDescriptorWrapper)(context.Instance)).Unwrap;
            if (values.Length == 2)
            {
                // Conversions.ToInteger throws when either part is not numeric, for example for
                // "a\5".
                int nr1 = Conversions.ToInteger(values[0]);
                int nr2 = Conversions.ToInteger(values[1]);
                // SymbolLoaded on the wrapped object is set to false before any file name is
                // assigned.
                NewLateBinding.LateSet(parent, null, "SymbolLoaded", new object[] { false }, null, null);
                // Each part is padded to two digits, so 12 and 5 give SymbolPath plus "12\05".
                // Strings.Right keeps only the last two digits, so a part of 123 becomes "23".
                string fileName = GlobalFile.SymbolPath + Strings.Right("00" + nr1.ToString(), 2) + @"\" + Strings.Right("00" + nr2.ToString(), 2);
                // The three extensions are tried in turn, and each file that exists overwrites
                // index 0 of SymbolName. With several files present, .wmf wins over .png and .png
                // over .bmp; with none present, SymbolName is not set.
                if (File.Exists(fileName + ".bmp"))
                {
                    NewLateBinding.LateSet(parent, null, "SymbolName", new object[] { 0, fileName + ".bmp" }, null, null);
                }
                if (File.Exists(fileName + ".png"))
                {
                    NewLateBinding.LateSet(parent, null, "SymbolName", new object[] { 0, fileName + ".png" }, null, null);
                }
                if (File.Exists(fileName + ".wmf"))
                {
                    NewLateBinding.LateSet(parent, null, "SymbolName", new object[] { 0, fileName + ".wmf" }, null, null);
                }
                // The returned number is the two parts, each formatted to at least two digits,
                // joined together. For example, "12\5" gives "1205", which is 1205, and "3\7"
                // gives "0307", which is 307.
                return Conversions.ToInteger(Strings.Format(nr1, "00") + Strings.Format(nr2, "00"));
            }
            else if (value is int)
            {
                return -1;
            }
            else
            {
                // Any other input, such as a string without exactly one backslash, returns the
                // wrapped object's current BackGroundSymbol value.
                return NewLateBinding.LateGet(parent, null, "BackGroundSymbol", new object[0], null, null, null);
            }
        }
    }
    /// <summary>
    /// Inside the ValvoTra namespace, the unqualified name BooleanConverter resolves to this class
    /// rather than to System.ComponentModel.BooleanConverter.
    /// </summary>
    public class BooleanConverter : System.ComponentModel.TypeConverter
    {
        public BooleanConverter() : base()
        {
        }
        // Overrides the GetStandardValuesSupported method of TypeConverter.
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }
        // Overrides the ConvertTo method of TypeConverter.
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            // For a string target, true and false map to the localized "*Yes" and "*No" texts and
            // strings pass through unchanged. Other values fall through to the base converter.
            if (destinationType == typeof(string))
            {
                if (value is bool)
                {
                    if ((bool)value)
                    {
                        return GlobalFile.Language.GetString("*Yes");
                    }
                    else
                    {
                        return GlobalFile.Language.GetString("*No");
                    }
                }
                else if (value is string)
                {
                    return value;
                }
            }
            else if (destinationType == typeof(bool))
            {
                if (value is bool)
                {
                    return value;
                }
                else if (value is string)
                {
                    // string.Compare with true ignores case, so the "*Yes" text in any casing
                    // matches. Any other string, including the "*No" text or an empty string,
                    // gives false.
                    if ((string.Compare(Conversions.ToString(value), GlobalFile.Language.GetString("*Yes"), true)) == 0)
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
        }
        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            if (destinationType == typeof(bool))
            {
                return true;
            }
            return base.CanConvertTo(context, destinationType);
        }
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            if (sourceType == typeof(string))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            if (value is string)
            {
                string s = value.ToString();
                // Unlike the bool branch of ConvertTo, this match is case-sensitive. A string
                // equal to neither text is returned unchanged, as a string.
                if (Operators.CompareString(s, GlobalFile.Language.GetString("*No"), false) == 0)
                {
                    return false;
                }
                else if (Operators.CompareString(s, GlobalFile.Language.GetString("*Yes"), false) == 0)
                {
                    return true;
                }
                return value;
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }
        // Overrides the GetStandardValues method of TypeConverter.
        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // The list holds the two texts, which the grid passes back as strings to ConvertFrom.
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(new string[]{
                GlobalFile.Language.GetString("*Yes"),
                GlobalFile.Language.GetString("*No")});
        }
    }
    #endregion
}
