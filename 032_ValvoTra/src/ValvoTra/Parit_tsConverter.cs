/*
 * Converts a parity code of 0, 1 or 2 to and from the labels that GlobalFile.Language returns for
 * the None, Even and Odd keys. The labels are looked up again on every call, so ConvertTo,
 * ConvertFrom and GetStandardValues must all see the same language for a shown label to convert
 * back to its code.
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
    public class ParitätsConverter : TypeConverter
    {
        // Methods
        public ParitätsConverter()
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
                // Ints outside 0 to 2 leave the switch and are handed to the base converter, which
                // gives the number's own text.
                switch (Conversions.ToInteger(value))
                {
                    case 0:
                        return GlobalFile.Language.GetString("*frmChannels_Parity_None");
                    case 1:
                        return GlobalFile.Language.GetString("*frmChannels_Parity_Even");
                    case 2:
                        return GlobalFile.Language.GetString("*frmChannels_Parity_Odd");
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
                string Parity = Conversions.ToString(value);
                string item = Parity;
                // Each typed or chosen label is compared, case-sensitively, against a fresh lookup
                // of the three localized labels.
                if ((Operators.CompareString(item, GlobalFile.Language.GetString("*frmChannels_Parity_None"), false) == 0))
                {
                    return 0;
                }
                if ((Operators.CompareString(item, GlobalFile.Language.GetString("*frmChannels_Parity_Even"), false) == 0))
                {
                    return 1;
                }
                if ((Operators.CompareString(item, GlobalFile.Language.GetString("*frmChannels_Parity_Odd"), false) == 0))
                {
                    return 2;
                }
                // Text that matches no label becomes 0, the None code, instead of raising an
                // error; a label left over from another language therefore turns into None.
                return 0;
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            string[] strArray = new string[] { GlobalFile.Language.GetString("*frmChannels_Parity_None"), GlobalFile.Language.GetString("*frmChannels_Parity_Even"), GlobalFile.Language.GetString("*frmChannels_Parity_Odd") };
            return new TypeConverter.StandardValuesCollection(strArray);
        }
    }
}
