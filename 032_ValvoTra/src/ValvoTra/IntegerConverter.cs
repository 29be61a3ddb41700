/*
 * Converts between int values and their decimal text for property editing, and turns any input
 * that is not a usable number string into 0.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{

    public class IntegerConverter : TypeConverter
    {

        public IntegerConverter()
        {
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) && value is int)
            {
                int i = Conversions.ToInteger(value);
                // int.ToString() formats with the current thread culture, not with the culture
                // argument.
                return i.ToString();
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

        /// <summary>
        /// Null, empty, non-numeric and non-string input all give 0 rather than an exception. A
        /// numeric string with a fractional part is rounded by Conversions.ToInteger, so for
        /// example "12.7" becomes 13.
        /// </summary>
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            if (value == null)
            {
                return 0;
            }
            if (value is string)
            {
                if (value.ToString().Length < 1)
                {
                    return 0;
                }
                if (Versioned.IsNumeric(value.ToString()))
                {
                    return Conversions.ToInteger(value);
                }
            }
            return 0;
        }
    }
}
