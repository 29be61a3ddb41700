/*
 * Two property-grid type converters for integer channel settings. AdrConverter shows an int as its
 * digits, reads typed text back through Conversion.Val and offers the values 0 to 31 as a
 * drop-down. KanalRatenConverter maps the codes 0 to 13 onto fixed rate texts, from "1000.0" for 0
 * down to "10.0" for 13, and maps those exact texts back; its drop-down lists the texts rather
 * than the codes. In both classes CanConvertFrom claims string so the grid lets the user type, and
 * anything that is not int-to-string or string-in goes to the base TypeConverter.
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
    /// GetStandardValuesExclusive keeps its base result, so the list is not exclusive and numbers
    /// outside it can still be typed and are not rejected here.
    /// </summary>
    public class AdrConverter : TypeConverter
    {
        /// <summary>
        /// Returning true makes the grid show a drop-down filled from GetStandardValues.
        /// </summary>
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            // Only int values are formatted here; a null or other-typed value falls through to the
            // base converter.
            if (((destinationType == typeof(string)) && (value is int)))
            {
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
                // Conversion.Val reads the leading numeric part of the text and yields 0 when
                // there is none, so "7abc" gives 7 and "abc" gives 0. Math.Round then rounds half
                // to even, so "2.5" gives 2, and the checked cast throws OverflowException for
                // results beyond the int range.
                return checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(value))));
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // 0x20 is 32 slots, and the loop sets each slot to its own index, giving 0 through 31.
            int[] abTemp = new int[0x20];
            int index = 0;
            do
            {
                abTemp[index] = index;
                index = checked(index + 1);
            }
            while (index <= 0x1f);
            // The collection holds boxed ints, so the grid shows each one through ConvertTo.
            return new TypeConverter.StandardValuesCollection(abTemp);
        }
    }

    /// <summary>
    /// Codes run 0 to 13, and the rate text grows as the code falls: 0 is "1000.0", 7 is "100.0"
    /// and 13 is "10.0".
    /// </summary>
    public class KanalRatenConverter : TypeConverter
    {
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (((destinationType == typeof(string)) && (value is int)))
            {
                // The int is compared as text against each code's decimal form, which gives the
                // same result as comparing the numbers.
                string item = value.ToString();
                if ((Operators.CompareString(item, Conversions.ToString(13), false) == 0))
                {
                    return "10.0";
                }
                if ((Operators.CompareString(item, Conversions.ToString(12), false) == 0))
                {
                    return "12.5";
                }
                if ((Operators.CompareString(item, Conversions.ToString(11), false) == 0))
                {
                    return "20.0";
                }
                if ((Operators.CompareString(item, Conversions.ToString(10), false) == 0))
                {
                    return "33.3";
                }
                if ((Operators.CompareString(item, Conversions.ToString(9), false) == 0))
                {
                    return "50.0";
                }
                if ((Operators.CompareString(item, Conversions.ToString(8), false) == 0))
                {
                    return "66.6";
                }
                if ((Operators.CompareString(item, Conversions.ToString(7), false) == 0))
                {
                    return "100.0";
                }
                if ((Operators.CompareString(item, Conversions.ToString(6), false) == 0))
                {
                    return "125.0";
                }
                if ((Operators.CompareString(item, Conversions.ToString(5), false) == 0))
                {
                    return "166.0";
                }
                if ((Operators.CompareString(item, Conversions.ToString(4), false) == 0))
                {
                    return "250.0";
                }
                if ((Operators.CompareString(item, Conversions.ToString(3), false) == 0))
                {
                    return "333.3";
                }
                if ((Operators.CompareString(item, Conversions.ToString(2), false) == 0))
                {
                    return "500.0";
                }
                if ((Operators.CompareString(item, Conversions.ToString(1), false) == 0))
                {
                    return "666.6";
                }
                if ((Operators.CompareString(item, Conversions.ToString(0), false) == 0))
                {
                    return "1000.0";
                }
                // Any int outside 0 to 13, for example 14 or -1, is shown as "10.0", the same text
                // as code 13, so turning that text back gives 13.
                return "10.0";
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
                // Matching is exact and case-sensitive, since CompareString is called with text
                // comparison off, so "10" or " 10.0" does not match "10.0".
                string Rate = value.ToString();
                string item = Rate;
                if ((Operators.CompareString(item, "10.0", false) == 0))
                {
                    return 13;
                }
                if ((Operators.CompareString(item, "12.5", false) == 0))
                {
                    return 12;
                }
                if ((Operators.CompareString(item, "20.0", false) == 0))
                {
                    return 11;
                }
                if ((Operators.CompareString(item, "33.3", false) == 0))
                {
                    return 10;
                }
                if ((Operators.CompareString(item, "50.0", false) == 0))
                {
                    return 9;
                }
                if ((Operators.CompareString(item, "66.6", false) == 0))
                {
                    return 8;
                }
                if ((Operators.CompareString(item, "100.0", false) == 0))
                {
                    return 7;
                }
                if ((Operators.CompareString(item, "125.0", false) == 0))
                {
                    return 6;
                }
                if ((Operators.CompareString(item, "166.0", false) == 0))
                {
                    return 5;
                }
                if ((Operators.CompareString(item, "250.0", false) == 0))
                {
                    return 4;
                }
                if ((Operators.CompareString(item, "333.3", false) == 0))
                {
                    return 3;
                }
                if ((Operators.CompareString(item, "500.0", false) == 0))
                {
                    return 2;
                }
                if ((Operators.CompareString(item, "666.6", false) == 0))
                {
                    return 1;
                }
                if ((Operators.CompareString(item, "1000.0", false) == 0))
                {
                    return 0;
                }
            }
            // A string with no match also reaches the base converter here, and the base
            // TypeConverter throws NotSupportedException for it.
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // The texts run from code 13 down to code 0, so the drop-down goes from the smallest
            // rate to the largest, and every entry has a match in ConvertFrom.
            string[] strArray = new string[] { "10.0", "12.5", "20.0", "33.3", "50.0", "66.6", "100.0", "125.0", "166.0", "250.0", "333.3", "500.0", "666.6", "1000.0" };
            return new TypeConverter.StandardValuesCollection(strArray);
        }
    }
}
