/*
 * Edits an int property in a property grid as a number that is either picked from 0 to 9 or typed
 * in. ConvertTo shows the int as its decimal digits, and ConvertFrom reads text back into an int.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    #region "Wert-Konverter für die Eigenschaftengrids..."
    public class NachkommaConverter : System.ComponentModel.TypeConverter
    {
        public NachkommaConverter() : base()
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
                // Conversion.Val reads the leading number of the string, with a period as decimal
                // separator, and ignores the rest; Math.Round then rounds half to even. So "3"
                // gives 3, "2.6" gives 3, "2.5" gives 2, "4x" gives 4, and "abc" or an empty
                // string gives 0. Typed values outside 0 to 9 pass through as they are.
                return Convert.ToInt32(Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(value))));
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }
        // Overrides the GetStandardValues method of TypeConverter.
        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // The list holds ints, which the grid shows through ConvertTo as their digits.
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(new int[]{0, 
		1, 
		2, 
		3, 
		4, 
		5, 
		6, 
		7, 
		8, 
		9});
        }
    }
    #endregion
}
