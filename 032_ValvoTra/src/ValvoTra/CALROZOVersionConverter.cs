/*
 * Maps each CALROZO_Version value to a fixed product display name for the property editor, and
 * maps those names back. Both directions fall back to CALROZO_DotNetPro: an enum value outside the
 * five named members is shown as "CALLARO Pro-RT", and any unrecognised text is read as Pro. All
 * conversions other than enum-to-string and string-to-enum are passed to the base TypeConverter.
 */
using System;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class CALROZOVersionConverter : System.ComponentModel.TypeConverter
    {
        public CALROZOVersionConverter() : base()
        {
        }

        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Returning false means the grid offers no drop-down list of standard values for this
            // property.
            return false;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // Only a CALROZO_Version value converted to string is handled here; every other pair
            // of value and target goes to the base converter.
            if (destinationType == typeof(string) && value is CALROZO_Version)
            {
                switch ((CALROZO_Version)value)
                {
                    case CALROZO_Version.CALROZO_DotNetCompactPlus:
                        return "CALLARO Kompakt-RT";

                    case CALROZO_Version.CALROZO_DotNetPro:
                        return "CALLARO Pro-RT";

                    case CALROZO_Version.CALROZO_DotNet_Light:
                        return "CALLARO Light-RT";

                    case CALROZO_Version.CALROZO_DotNet_Server:
                        return "CALLARO Server-RT";

                    case CALROZO_Version.CALROZO_DotNet_Embedded_C:
                        return "CALLARO embedded-C-RT";

                    // Any member not listed above is shown under the Pro-RT name, so reading that
                    // text back yields CALROZO_DotNetPro rather than the original value.
                    default:
                        return "CALLARO Pro-RT";
                }
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType)
        {
            if (sourceType == typeof(string))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if (value is string)
            {
                string sValue = Conversions.ToString(value);

                // The comparison is exact and case-sensitive, so these texts must stay identical
                // to the ones ConvertTo produces, or the round trip breaks.
                switch (sValue)
                {
                    case string _ when sValue == "CALLARO Kompakt-RT":
                        return CALROZO_Version.CALROZO_DotNetCompactPlus;

                    case string _ when sValue == "CALLARO Light-RT":
                        return CALROZO_Version.CALROZO_DotNet_Light;

                    case string _ when sValue == "CALLARO Pro-RT":
                        return CALROZO_Version.CALROZO_DotNetPro;

                    case string _ when sValue == "CALLARO Server-RT":
                        return CALROZO_Version.CALROZO_DotNet_Server;

                    case string _ when sValue == "CALLARO embedded-C-RT":
                        return CALROZO_Version.CALROZO_DotNet_Embedded_C;

                    // Unknown or empty text raises no error; it becomes CALROZO_DotNetPro.
                    default:
                        return CALROZO_Version.CALROZO_DotNetPro;
                }
            }
            // Non-string values are passed to the base converter.
            return base.ConvertFrom(context, culture, value);
        }
    }
}
