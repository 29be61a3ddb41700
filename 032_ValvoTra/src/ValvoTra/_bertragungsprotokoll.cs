/*
 * Converts a channel's transfer-protocol code, 0 or 1, to and from its label for a property grid.
 * ConvertTo and GetStandardValues pick the label set from the dranetraNr of the Channel being
 * edited, while ConvertFrom reads no channel and accepts both sets. Those two methods need
 * context.Instance to be a ChannelPropertyDescriptorWrapper whose Unwrap is a Channel, or their
 * casts throw.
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
    /// The labels depend on the channel's dranetraNr. When it is 0x40 the S5-Link labels are used; for
    /// any other value the plain UDP and TCP\IP labels are used. Either way the codes are still 0
    /// and 1.
    /// </summary>
    public class ÜbertragungsprotokollConverter : TypeConverter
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
                        // The channel is read again in each case branch, so the label follows the
                        // current dranetraNr; for example, 0x40 with code 1 gives the ModuCon
                        // label.
                        if ((((Channel)((ChannelPropertyDescriptorWrapper)context.Instance).Unwrap).dranetraNr == 0x40))
                        {
                            return "S5 H1-ISO (S5-Link)";
                        }
                        return "UDP";

                    case 1:
                        if ((((Channel)((ChannelPropertyDescriptorWrapper)context.Instance).Unwrap).dranetraNr == 0x40))
                        {
                            return @"TCP\IP (S5Link++)(ModuCon)";
                        }
                        return @"TCP\IP";
                }
            }
            // Codes other than 0 and 1 reach the base converter and are shown as digits without
            // any channel lookup.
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
                // Both label sets are accepted whatever the current dranetraNr is, so a label from the
                // other driver still maps to the same code.
                if (((Operators.CompareString(item, "UDP", false) == 0) | (Operators.CompareString(item, "S5 H1-ISO (S5-Link)", false) == 0)))
                {
                    return 0;
                }
                // The single | evaluates both comparisons, which gives the same result here as ||.
                if (((Operators.CompareString(item, @"TCP\IP", false) == 0) | (Operators.CompareString(item, @"TCP\IP (S5Link++)(ModuCon)", false) == 0)))
                {
                    return 1;
                }
                // Text matching none of the four labels, including a case variant such as "udp",
                // is returned as the same string.
                return value;
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // Only the set that ConvertTo uses for this channel is offered, so a picked entry
            // shows again as the same label.
            if ((((Channel)((ChannelPropertyDescriptorWrapper)context.Instance).Unwrap).dranetraNr == 0x40))
            {
                string[] abTemp = new string[] { "S5 H1-ISO (S5-Link)", @"TCP\IP (S5Link++)(ModuCon)" };
                return new TypeConverter.StandardValuesCollection(abTemp);
            }
            string[] strArray = new string[] { "UDP", @"TCP\IP" };
            return new TypeConverter.StandardValuesCollection(strArray);
        }
    }
}
