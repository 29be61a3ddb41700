/*
 * Maps SkalaPosition values to localized text and back so the position can be chosen from a
 * drop-down in a property grid. All three conversion paths look up the same four resource keys
 * through GlobalFile.Language.GetString. ConvertFrom tests incoming text against those lookups, so
 * each offered entry returns its own position. Unknown input becomes SkalaPosition.Left in both
 * directions.
 */
using System;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class SkalaPositionConverter : System.ComponentModel.TypeConverter
    {
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // Only a SkalaPosition going to string is translated here; other requests go to the
            // base converter.
            if ( destinationType == typeof(string) && value is SkalaPosition )
            {
                switch ( (SkalaPosition)value )
                {
                    case SkalaPosition.Right:
                        return GlobalFile.Language.GetString("*SkalaPosition_Right");
                    case SkalaPosition.Left:
                        return GlobalFile.Language.GetString("*SkalaPosition_Left");
                    case SkalaPosition.Bottom:
                        return GlobalFile.Language.GetString("*SkalaPosition_Bottom");
                    case SkalaPosition.Top:
                        return GlobalFile.Language.GetString("*SkalaPosition_Top");
                    // An undefined SkalaPosition value is shown as Left, the same default
                    // ConvertFrom uses.
                    default:
                        return GlobalFile.Language.GetString("*SkalaPosition_Left");
                }
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType)
        {
            // Accepting string lets the grid send the chosen or typed text to ConvertFrom.
            if ( sourceType == typeof(string) )
                return true;

            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if ( value is string )
            {
                string newVal = Conversions.ToString(value);

                // The comparison is exact and case-sensitive against the current language's text,
                // so typed text with different casing falls through to the default.
                if ( newVal == GlobalFile.Language.GetString("*SkalaPosition_Left") )
                    return SkalaPosition.Left;
                if ( newVal == GlobalFile.Language.GetString("*SkalaPosition_Right") )
                    return SkalaPosition.Right;
                if ( newVal == GlobalFile.Language.GetString("*SkalaPosition_Top") )
                    return SkalaPosition.Top;
                if ( newVal == GlobalFile.Language.GetString("*SkalaPosition_Bottom") )
                    return SkalaPosition.Bottom;

                // Text that matches none of the four positions, including an empty string, becomes
                // Left.
                return SkalaPosition.Left;
            }

            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // This order sets the drop-down order and differs from the switch order in ConvertTo.
            // Only the key texts must agree with ConvertFrom.
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(new string[] { GlobalFile.Language.GetString("*SkalaPosition_Left"),
                                                                                                   GlobalFile.Language.GetString("*SkalaPosition_Right"),
                                                                                                   GlobalFile.Language.GetString("*SkalaPosition_Top"),
                                                                                                   GlobalFile.Language.GetString("*SkalaPosition_Bottom")});
        }
    }
}
