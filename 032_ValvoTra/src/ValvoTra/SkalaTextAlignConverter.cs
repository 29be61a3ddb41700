/*
 * Converts SkalaTextAlign values to localized text and back for a property-grid drop-down, using
 * three resource keys looked up through GlobalFile.Language.GetString. ConvertTo, ConvertFrom and
 * GetStandardValues share those lookups, so each offered entry returns its own alignment. Unknown
 * input becomes SkalaTextAlign.LeftTop in both directions.
 */
using System;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class SkalaTextAlignConverter : System.ComponentModel.TypeConverter
    {
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // Only a SkalaTextAlign going to string is translated; all other requests go to the
            // base converter.
            if ( destinationType == typeof(string) && value is SkalaTextAlign )
            {
                switch ( (SkalaTextAlign)value )
                {
                    case SkalaTextAlign.LeftTop:
                        return GlobalFile.Language.GetString("*SkalaTextAlign_LeftTop");
                    case SkalaTextAlign.Center:
                        return GlobalFile.Language.GetString("*SkalaTextAlign_Center");
                    case SkalaTextAlign.RightBottom:
                        return GlobalFile.Language.GetString("*SkalaTextAlign_RightBottom");
                    // An undefined SkalaTextAlign value is shown with the LeftTop text.
                    default:
                        return GlobalFile.Language.GetString("*SkalaTextAlign_LeftTop");
                }
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType)
        {
            // Accepting string lets the selected text reach ConvertFrom.
            if ( sourceType == typeof(string) )
                return true;

            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if ( value is string )
            {
                string newVal = Conversions.ToString(value);

                // The match is exact against the current language's text, and the first matching
                // key decides the result.
                if ( newVal == GlobalFile.Language.GetString("*SkalaTextAlign_LeftTop") )
                    return SkalaTextAlign.LeftTop;
                if ( newVal == GlobalFile.Language.GetString("*SkalaTextAlign_Center") )
                    return SkalaTextAlign.Center;
                if ( newVal == GlobalFile.Language.GetString("*SkalaTextAlign_RightBottom") )
                    return SkalaTextAlign.RightBottom;

                // Unmatched text, such as an empty string, becomes LeftTop, the same default
                // ConvertTo uses.
                return SkalaTextAlign.LeftTop;
            }

            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // These three entries appear in this order in the drop-down, and each is a string that
            // ConvertFrom maps back.
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(new string[] { GlobalFile.Language.GetString("*SkalaTextAlign_LeftTop"),
                                                                                                   GlobalFile.Language.GetString("*SkalaTextAlign_Center"),
                                                                                                   GlobalFile.Language.GetString("*SkalaTextAlign_RightBottom")});
        }
    }
}
