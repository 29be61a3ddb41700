/*
 * Converts a stored number from 0 to 2 to a localized choice and back, for a property grid
 * drop-down. 0 shows the "*RechtsBündig" text, 1 shows "*Mittig" and 2 shows "*LinksBündig".
 * GetStandardValues lists the three texts, ConvertTo turns the number into one of them and
 * ConvertFrom turns a chosen text back into its number. The texts are looked up in
 * GlobalFile.Language at call time.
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
    public class DezimalAusrichtungConverter : System.ComponentModel.TypeConverter
    {
        public DezimalAusrichtungConverter() : base()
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
            // Only an int headed for a string is translated here; other combinations go to the
            // base converter.
            if (destinationType == typeof(string) & value is int)
            {
                switch (Conversions.ToInteger(value))
                {
                    case 0:
                        {
                            return GlobalFile.Language.GetString("*RechtsBündig");
                        }
                    case 1:
                        {
                            return GlobalFile.Language.GetString("*Mittig");
                        }
                    case 2:
                        {
                            return GlobalFile.Language.GetString("*LinksBündig");
                        }
                    // Any other int, such as 3 or -1, shows the same text as 0.
                    default:
                        {
                            return GlobalFile.Language.GetString("*RechtsBündig");
                        }
                }
            }
            return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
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
                string s = Conversions.ToString(value);
                string localS = s;
                // Each comparison is case-sensitive and exact against the current language's
                // texts. Each text maps to one number, so the order of the checks does not change
                // the result.
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*LinksBündig"), false) == 0)
                {
                    return 2;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*Mittig"), false) == 0)
                {
                    return 1;
                }
                if (Operators.CompareString(localS, GlobalFile.Language.GetString("*RechtsBündig"), false) == 0)
                {
                    return 0;
                }
                // An unmatched string, including an empty one, becomes 0, the same number whose
                // text the default case of ConvertTo shows.
                return 0;
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }
        // Overrides the GetStandardValues method of TypeConverter.
        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // The list order is "*LinksBündig", "*Mittig", "*RechtsBündig", the reverse of the
            // numbers 2, 1, 0. A position in this list is therefore not the stored value; the
            // chosen text is mapped through ConvertFrom.
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(new string[]{GlobalFile.Language.GetString("*LinksBündig"), 
		GlobalFile.Language.GetString("*Mittig"), 
		GlobalFile.Language.GetString("*RechtsBündig")});
        }
    }
    #endregion
}
