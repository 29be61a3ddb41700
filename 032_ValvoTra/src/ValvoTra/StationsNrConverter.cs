/*
 * Lets a property grid edit a station number as plain text and offers the numbers 0 to 255 as a
 * drop-down.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Runtime.CompilerServices;

using Microsoft.VisualBasic;

namespace ValvoTra
{
    public class StationsNrConverter : TypeConverter
    {
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (((destinationType == typeof(string)) && (value is int)))
            {
                // Any int is shown as its digits, including ones outside the offered list.
                return value.ToString();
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
                // Conversion.Val reads the leading number and gives 0 for text without one,
                // rounding is half to even, and the checked cast throws OverflowException outside
                // the int range. So "300" becomes 300 even though the list stops at 255.
                return checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(value))));
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // The loop sets each of the 256 slots to its own index, giving 0 through 255.
            int[] abTemp = new int[256];
            int index = 0;
            do
            {
                abTemp[index] = index;
                index = checked(index + 1);
            }
            while (index <= 255);
            return new TypeConverter.StandardValuesCollection(abTemp);
        }
    }
}
