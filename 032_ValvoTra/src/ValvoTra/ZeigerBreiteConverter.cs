/*
 * Edits an int property in a property grid as a whole number that is either picked from a
 * drop-down of 1 to 16 or typed in. ConvertTo shows the int as its digits, and ConvertFrom parses
 * text back into an int.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
    #region "Wert-Konverter für die Eigenschaftengrids..."
    public class ZeigerBreiteConverter : System.ComponentModel.TypeConverter
    {
        public ZeigerBreiteConverter() : base()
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
                return value.ToString();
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
                int result_value = -1;
                // int.TryParse sets its out value to 0 when parsing fails, so "abc" or an empty
                // string gives 0 rather than the starting -1. "7" gives 7, and numbers outside 1
                // to 16 are accepted as typed.
                int.TryParse((string)value, out result_value);
                return result_value;
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }
        // Overrides the GetStandardValues method of TypeConverter.
        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // The list holds ints, which the grid shows through ConvertTo as their digits.
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(new int[]{1, 
		2, 
		3, 
		4, 
		5, 
		6, 
		7, 
		8, 
		9, 
		10, 
		11, 
		12, 
		13, 
		14, 
		15, 
		16});
        }
    }
    #endregion
}
