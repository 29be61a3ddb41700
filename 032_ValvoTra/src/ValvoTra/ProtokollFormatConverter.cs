/*
 * Converts a channel's protocol-format code to and from text, choosing the mapping from the
 * dranetraNr of the Channel being edited. ConvertTo, ConvertFrom and GetStandardValues each read
 * that number afresh from context.Instance, which must be a ChannelPropertyDescriptorWrapper whose
 * Unwrap is a Channel; otherwise the casts throw.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Runtime.CompilerServices;

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    /// <summary>
    /// The meaning depends on dranetraNr. When it is 1, the value is a plain number chosen from "1" and
    /// "2". Otherwise 0 means ASCII and any other int means RTU.
    /// </summary>
    public class ProtokollFormatConverter : TypeConverter
    {
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (((destinationType == typeof(string)) && (value is int)))
            {
                int val = Conversions.ToInteger(value);
                // With dranetraNr 1 the int is shown as plain digits, so 2 shows as "2".
                if ((((Channel)((ChannelPropertyDescriptorWrapper)context.Instance).Unwrap).dranetraNr == 1))
                {
                    return val.ToString();
                }
                int num2 = val;
                if (num2 == 0)
                {
                    return "ASCII";
                }
                // Every non-zero code shows as "RTU", so 2 shows as "RTU" but converts back to 1.
                return "RTU";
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
                string item = Conversions.ToString(value);
                if ((((Channel)((ChannelPropertyDescriptorWrapper)context.Instance).Unwrap).dranetraNr == 1))
                {
                    // Conversions.ToInteger parses the text as a number, so "2" gives 2. It throws
                    // for text that is not numeric, and nothing here limits the result to 1 or 2.
                    return Conversions.ToInteger(item);
                }
                if ((Operators.CompareString(item, "ASCII", false) == 0))
                {
                    return 0;
                }
                if ((Operators.CompareString(item, "RTU", false) == 0))
                {
                    return 1;
                }
            }
            // Unmatched text when dranetraNr is not 1, such as "rtu", is handed to the base converter.
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // The drop-down uses the same dranetraNr test as the conversions, so under the current
            // channel its entries always convert back.
            if ((((Channel)((ChannelPropertyDescriptorWrapper)context.Instance).Unwrap).dranetraNr == 1))
            {
                string[] strArray = new string[] { "1", "2" };
                return new TypeConverter.StandardValuesCollection(strArray);
            }
            string[] abTemp = new string[] { "ASCII", "RTU" };
            return new TypeConverter.StandardValuesCollection(abTemp);
        }
    }
}
