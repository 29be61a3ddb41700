/*
 * Maps DBReportMode values to localized text and back for editing in a property grid, using four
 * resource keys looked up through GlobalFile.Language.GetString. ConvertTo, ConvertFrom and
 * GetStandardValues all rely on the same lookups, so every list entry converts back to its own
 * mode. Anything unknown becomes DBReportMode.ByDate in both directions.
 */
using System;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class DBReportModeConverter : System.ComponentModel.TypeConverter
    {
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // Only a DBReportMode going to string is translated here; all other cases go to the
            // base converter.
            if ( destinationType == typeof(string) && value is DBReportMode )
            {
                switch ( (DBReportMode)value )
                {
                    case DBReportMode.ByDate:
                        return GlobalFile.Language.GetString("*DBReportMode_ByDate");
                    case DBReportMode.ByName:
                        return GlobalFile.Language.GetString("*DBReportMode_ByName");
                    case DBReportMode.Database:
                        return GlobalFile.Language.GetString("*DBReportMode_Database");
                    case DBReportMode.VDF:
                        return GlobalFile.Language.GetString("*DBReportMode_VDF");
                    // An undefined DBReportMode value is displayed as ByDate.
                    default:
                        return GlobalFile.Language.GetString("*DBReportMode_ByDate");
                }
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType)
        {
            // Declaring string as a source is what routes edited text into ConvertFrom.
            if ( sourceType == typeof(string) )
                return true;

            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if ( value is string )
            {
                string newVal = Conversions.ToString(value);

                // Each test fetches the current language's text and compares it exactly; the first
                // match wins, so if two keys resolved to the same text, the earlier mode would be
                // chosen.
                if ( newVal == GlobalFile.Language.GetString("*DBReportMode_ByDate") )
                    return DBReportMode.ByDate;
                if ( newVal == GlobalFile.Language.GetString("*DBReportMode_ByName") )
                    return DBReportMode.ByName;
                if ( newVal == GlobalFile.Language.GetString("*DBReportMode_Database") )
                    return DBReportMode.Database;
                if ( newVal == GlobalFile.Language.GetString("*DBReportMode_VDF") )
                    return DBReportMode.VDF;

                // Text that matches no mode becomes ByDate, keeping both directions on the same
                // default.
                return DBReportMode.ByDate;
            }

            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // The drop-down shows the four modes in this order, and each string is exactly what
            // ConvertFrom will match.
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(new string[] { GlobalFile.Language.GetString("*DBReportMode_ByDate"),
                                                                                                   GlobalFile.Language.GetString("*DBReportMode_ByName"),
                                                                                                   GlobalFile.Language.GetString("*DBReportMode_Database"),
                                                                                                   GlobalFile.Language.GetString("*DBReportMode_VDF")});
        }
    }
}
