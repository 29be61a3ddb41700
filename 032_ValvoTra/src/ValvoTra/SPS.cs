/*
 * Four property-grid converters for PLC-related channel settings, each pairing int codes with
 * display text and a drop-down. SPSTypConverter maps 0 and 1 to "S5" and "S7", S7TypConverter maps
 * 0 and 1 to "S7-300/-400" and "S7-200", and AdrArtConverter maps 0 to 2 to labels looked up
 * through GlobalFile.Language. IRQAdrConverter shows plain numbers, reads text through
 * Conversion.Val and offers 2 to 16. The three name converters compare text case-sensitively and
 * hand back an unmatched string unchanged, and all four pass other types to the base
 * TypeConverter.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Globalization;
using System.Runtime.CompilerServices;
using System.Text;

namespace ValvoTra
{
    public class SPSTypConverter : TypeConverter
    {
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (((destinationType == typeof(string)) && (value is int)))
            {
                // Ints other than 0 and 1 fall out of the switch to the base converter, which
                // shows their digits.
                switch (Conversions.ToInteger(value))
                {
                    case 0:
                        return "S5";

                    case 1:
                        return "S7";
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
                if ((Operators.CompareString(item, "S5", false) == 0))
                {
                    return 0;
                }
                if ((Operators.CompareString(item, "S7", false) == 0))
                {
                    return 1;
                }
                // Unmatched text such as "s7" is returned as the same string object, not converted
                // to an int.
                return value;
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            string[] strArray = new string[] { "S5", "S7" };
            return new TypeConverter.StandardValuesCollection(strArray);
        }
    }

    /// <summary>
    /// Shows and reads a plain int; only the range of its drop-down sets it apart from the other
    /// number converters.
    /// </summary>
    public class IRQAdrConverter : TypeConverter
    {
        // Methods
        public IRQAdrConverter()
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
                // Conversion.Val takes the leading number of the text, or 0 when there is none,
                // Math.Round rounds half to even, and the checked cast throws on int overflow. So
                // "3.5" gives 4 and "x" gives 0, which is below the offered range but is not
                // rejected.
                return checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(value))));
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            int[] Zahl = new int[15];
            int index = 0;
            do
            {
                // Each slot holds its index plus 2, so the 15 slots carry 2 through 16.
                Zahl[index] = checked(index + 2);
                index = checked(index + 1);
            }
            while (index <= 14);
            return new TypeConverter.StandardValuesCollection(Zahl);
        }
    }

    public class AdrArtConverter : TypeConverter
    {
        // Methods
        public AdrArtConverter()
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
                int num = Conversions.ToInteger(value);
                switch (num)
                {
                    case 0:
                        // The labels come from GlobalFile.Language on each call, so they follow
                        // whatever language is loaded at that moment.
                        return GlobalFile.Language.GetString("*frmChannels_AdrArt_S5");

                    case 1:
                        return GlobalFile.Language.GetString("*frmChannels_AdrArt_S7");

                    case 2:
                        return GlobalFile.Language.GetString("*frmChannels_AdrArt_Bosch");
                }
            }
            // Codes other than 0 to 2 reach the base converter and show as digits.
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
            if ((value is string))
            {
                string adrart = Conversions.ToString(value);
                string item = adrart;
                // Each comparison looks the label up again and matches it case-sensitively against
                // the text from the grid.
                if ((Operators.CompareString(item, GlobalFile.Language.GetString("*frmChannels_AdrArt_S5"), false) == 0))
                {
                    return 0;
                }
                if ((Operators.CompareString(item, GlobalFile.Language.GetString("*frmChannels_AdrArt_S7"), false) == 0))
                {
                    return 1;
                }
                if ((Operators.CompareString(item, GlobalFile.Language.GetString("*frmChannels_AdrArt_Bosch"), false) == 0))
                {
                    return 2;
                }
                // Text that matches none of the three current labels, for instance a label from a
                // language that is no longer loaded, comes back unchanged as a string.
                return value;
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            string[] strArray = new string[] { GlobalFile.Language.GetString("*frmChannels_AdrArt_S5"), GlobalFile.Language.GetString("*frmChannels_AdrArt_S7"), GlobalFile.Language.GetString("*frmChannels_AdrArt_Bosch") };
            return new TypeConverter.StandardValuesCollection(strArray);
        }
    }

    /// <summary>
    /// Codes are 0 for "S7-300/-400" and 1 for "S7-200". ConvertFrom tests the names in the
    /// opposite order, which gives the same result because both tests are exact matches.
    /// </summary>
    public class S7TypConverter : TypeConverter
    {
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
                        return "S7-300/-400";
                    case 1:
                        return "S7-200";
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
                if ((Operators.CompareString(item, "S7-200", false) == 0))
                {
                    return 1;
                }
                if ((Operators.CompareString(item, "S7-300/-400", false) == 0))
                {
                    return 0;
                }
                return value;
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // "S7-200" is listed first, so the drop-down runs from code 1 to code 0; the code
            // comes from ConvertFrom's name match, not from the position in the list.
            string[] strArray = new string[] { "S7-200", "S7-300/-400" };
            return new TypeConverter.StandardValuesCollection(strArray);
        }
    }
}
