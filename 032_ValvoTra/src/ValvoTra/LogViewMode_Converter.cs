/*
 * Two converters present enum properties in the property grid as texts from GlobalFile.Language.
 * LogViewModeConverter handles LogViewMode (SysLOG, NotificationLOG), and LogViewMenuModeConverter
 * handles MenuMode (FullMenu, CompactMenu). Each turns a value into its localised text, reads such
 * text back and offers both texts as a drop-down list. Unknown values and unrecognised text fall
 * back to SysLOG or FullMenu, so string input never raises an error.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class LogViewModeConverter : System.ComponentModel.TypeConverter
    {
        public LogViewModeConverter() : base()
        {
        }

        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Returning true makes the grid show the two texts from GetStandardValues.
            return true;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) && value is LogViewMode)
            {
                switch ((LogViewMode)value)
                {
                    case LogViewMode.SysLOG:
                        return GlobalFile.Language.GetString("*LogViewMode_SysLOG");

                    case LogViewMode.NotificationLOG:
                        return GlobalFile.Language.GetString("*LogViewMode_NotificationLOG");

                    // Any other value is shown with the SysLOG text, so it reads back as SysLOG.
                    default:
                        return GlobalFile.Language.GetString("*LogViewMode_SysLOG");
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

                // The texts are fetched from GlobalFile.Language on each call and compared exactly
                // and case-sensitively with the input.
                switch (sValue)
                {
                    case string _ when sValue == GlobalFile.Language.GetString("*LogViewMode_SysLOG"):
                        return LogViewMode.SysLOG;

                    case string _ when sValue == GlobalFile.Language.GetString("*LogViewMode_NotificationLOG"):
                        return LogViewMode.NotificationLOG;

                    default:
                        // Text that matches neither entry, including empty text, becomes SysLOG
                        // rather than an error.
                        return LogViewMode.SysLOG;
                }
            }
            // Non-string values are passed to the base converter.
            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // The list order is SysLOG, then NotificationLOG. Both texts come from the same keys
            // ConvertFrom compares against, so a picked entry maps back to its value.
            string[] Auswahl = new string[] { GlobalFile.Language.GetString("*LogViewMode_SysLOG"), GlobalFile.Language.GetString("*LogViewMode_NotificationLOG") };
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(Auswahl);
        }
    }

    public class LogViewMenuModeConverter : System.ComponentModel.TypeConverter
    {
        public LogViewMenuModeConverter() : base()
        {
        }

        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Returning true makes the grid show the full and compact texts from
            // GetStandardValues.
            return true;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) && value is MenuMode)
            {
                switch ((MenuMode)value)
                {
                    case MenuMode.FullMenu:
                        return GlobalFile.Language.GetString("*LogViewMenuMode_Full");

                    case MenuMode.CompactMenu:
                        return GlobalFile.Language.GetString("*LogViewMenuMode_Compact");

                    default:
                        // Values other than the two members are shown with the full-menu text and
                        // read back as FullMenu.
                        return GlobalFile.Language.GetString("*LogViewMenuMode_Full");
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

                // This is an exact, case-sensitive comparison against texts fetched on each call.
                switch (sValue)
                {
                    case string _ when sValue == GlobalFile.Language.GetString("*LogViewMenuMode_Full"):
                        return MenuMode.FullMenu;

                    case string _ when sValue == GlobalFile.Language.GetString("*LogViewMenuMode_Compact"):
                        return MenuMode.CompactMenu;

                    default:
                        // Unmatched text, including empty text, becomes FullMenu instead of
                        // failing.
                        return MenuMode.FullMenu;
                }
            }
            // Non-string values are passed to the base converter.
            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Full comes first, then Compact. These use the same keys as ConvertFrom, so each
            // entry converts back to its own member.
            string[] Auswahl = new string[] { GlobalFile.Language.GetString("*LogViewMenuMode_Full"), GlobalFile.Language.GetString("*LogViewMenuMode_Compact") };
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(Auswahl);
        }
    }
}
