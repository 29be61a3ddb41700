/*
 * Two property-grid converters that map small protocol or device-type codes to fixed names and
 * back. MTCPTypConverter knows code 0 as "MELSEC-A 1E" and code 2 as "MELSEC-Q 3E", and
 * FXTypConverter knows 0 as "FX" and 1 as "FX2N". Each offers exactly its names as a drop-down,
 * compares typed text case-sensitively, and returns an unmatched string as that same string rather
 * than an int. Values that are not int-to-string or string-in go to the base TypeConverter.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Globalization;
using System.Runtime.CompilerServices;

namespace ValvoTra
{
    /// <summary>
    /// Codes are 0 and 2, and 1 has no name in either direction.
    /// </summary>
    public class MTCPTypConverter : TypeConverter
    {
        // Methods
        public MTCPTypConverter()
        {
        }

        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (((destinationType == typeof(string)) && (value is int)))
            {
                switch (Conversions.ToInteger(value))
                {
                    case 0:
                        return "MELSEC-A 1E";

                    case 1:
                        // Code 1, like any other unlisted int, leaves the switch and is shown by
                        // the base converter as its digits, "1".
                        break;

                    case 2:
                        return "MELSEC-Q 3E";
                }
            }
            return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
        }

        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            if ((sourceType == typeof(string)))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            if ((value is string))
            {
                string Protokoll = Conversions.ToString(value);
                string item = Protokoll;
                if ((Operators.CompareString(item, "MELSEC-A 1E", false) == 0))
                {
                    return 0;
                }
                if ((Operators.CompareString(item, "MELSEC-Q 3E", false) == 0))
                {
                    return 2;
                }
                // Unmatched text, such as "melsec-a 1e" in another case, is returned as the
                // original string object, not as an int.
                return value;
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // Only the two named codes are offered, so code 1 cannot be picked from the list.
            string[] strArray = new string[] { "MELSEC-A 1E", "MELSEC-Q 3E" };
            return new TypeConverter.StandardValuesCollection(strArray);
        }
    }

    public class FXTypConverter : TypeConverter
    {
        // Methods
        public FXTypConverter()
        {
        }

        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (((destinationType == typeof(string)) && (value is int)))
            {
                switch (Conversions.ToInteger(value))
                {
                    case 0:
                        return "FX";

                    case 1:
                        return "FX2N";
                }
            }
            return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
        }

        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            if ((sourceType == typeof(string)))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            if ((value is string))
            {
                string Protokoll = Conversions.ToString(value);
                string item = Protokoll;
                if ((Operators.CompareString(item, "FX", false) == 0))
                {
                    return 0;
                }
                if ((Operators.CompareString(item, "FX2N", false) == 0))
                {
                    return 1;
                }
                // Any other text, including "FX2n", comes back unchanged as a string.
                return value;
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            string[] strArray = new string[] { "FX", "FX2N" };
            return new TypeConverter.StandardValuesCollection(strArray);
        }
    }
}
