/*
 * Shows an int property as one of two fixed texts, "60" for 0 and "100" for any other int, in a
 * property grid drop-down, and maps an entered text back to a number. ConvertFrom returns 0 for
 * "60" and 128 for any other nonzero whole number, so a value chosen from the list shows the same
 * text again afterwards.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    #region "Wert-Konverter für die Eigenschaftengrids..."
    public class TeilungsConverter : System.ComponentModel.TypeConverter
    {
        public TeilungsConverter() : base()
        {
        }
        // Overrides the GetStandardValuesSupported method of TypeConverter.
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) & value is int)
            {
                // Only 0 shows "60"; every other int, for example 1 or 128, shows "100".
                if (Conversions.ToInteger(value) == 0)
                {
                    return "60";
                }
                else
                {
                    return "100";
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
            int i = 0;
            // Non-string values, and strings that are not whole numbers, are returned unchanged.
            if (value is string && int.TryParse(Conversions.ToString(value), out i))
            {
                // A parsed 0 returns the original string instead of an int.
                if (i == 0)
                {
                    return value;
                }
                else
                {
                    // "60" maps back to 0 and every other nonzero number maps to 128, so "100"
                    // gives 128. ConvertTo then shows 128 as "100" again.
                    if (Conversions.ToInteger(value) == 60)
                    {
                        return (0);
                    }
                    else
                    {
                        return (128);
                    }
                }
            }
            else
            {
                return value;
            }
        }
        // Overrides the GetStandardValues method of TypeConverter.
        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // The list holds the two display texts, which the grid passes back to ConvertFrom as
            // strings.
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(new string[] { "60", "100" });
        }
    }
    #endregion
}
