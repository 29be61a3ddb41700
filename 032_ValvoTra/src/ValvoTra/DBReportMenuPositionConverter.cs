/*
 * Translates MenuPosition values to and from localized display text, so a property grid can show
 * and edit them as a drop-down list. ConvertTo and GetStandardValues look up the same six resource
 * keys through GlobalFile.Language.GetString. ConvertFrom compares incoming text against those
 * same lookups, so a chosen list entry converts back to the enum it came from. Unknown input in
 * either direction becomes MenuPosition.Middle. The text is looked up on every call, so the
 * mapping follows whichever language is current at that moment.
 */
using System;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class DBReportMenuPositionConverter : System.ComponentModel.TypeConverter
    {
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // Only a MenuPosition going to string is handled here; every other value and target
            // pair is passed to the base TypeConverter.
            if ( destinationType == typeof(string) && value is MenuPosition )
            {
                switch ( (MenuPosition)value )
                {
                    case MenuPosition.Middle:
                        return GlobalFile.Language.GetString("*DBReportMenuPosition_Middle");
                    case MenuPosition.Left:
                        return GlobalFile.Language.GetString("*DBReportMenuPosition_Left");
                    case MenuPosition.Top:
                        return GlobalFile.Language.GetString("*DBReportMenuPosition_Top");
                    case MenuPosition.Right:
                        return GlobalFile.Language.GetString("*DBReportMenuPosition_Right");
                    case MenuPosition.Bottom:
                        return GlobalFile.Language.GetString("*DBReportMenuPosition_Bottom");
                    case MenuPosition.Positionable:
                        return GlobalFile.Language.GetString("*DBReportMenuPosition_Positionable");
                    // A MenuPosition outside the six named members, such as one cast from an
                    // out-of-range int, is shown with the Middle text.
                    default:
                        return GlobalFile.Language.GetString("*DBReportMenuPosition_Middle");
                }
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType)
        {
            // Accepting string lets the grid hand the selected or typed text back to ConvertFrom.
            if ( sourceType == typeof(string) )
                return true;

            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if ( value is string )
            {
                string newVal = Conversions.ToString(value);

                // This is an exact, case-sensitive match against the current language's text. Text
                // stored under another language, or typed with different casing, matches none of
                // the six entries.
                if ( newVal == GlobalFile.Language.GetString("*DBReportMenuPosition_Middle") )
                    return MenuPosition.Middle;
                if ( newVal == GlobalFile.Language.GetString("*DBReportMenuPosition_Left") )
                    return MenuPosition.Left;
                if ( newVal == GlobalFile.Language.GetString("*DBReportMenuPosition_Top") )
                    return MenuPosition.Top;
                if ( newVal == GlobalFile.Language.GetString("*DBReportMenuPosition_Right") )
                    return MenuPosition.Right;
                if ( newVal == GlobalFile.Language.GetString("*DBReportMenuPosition_Bottom") )
                    return MenuPosition.Bottom;
                if ( newVal == GlobalFile.Language.GetString("*DBReportMenuPosition_Positionable") )
                    return MenuPosition.Positionable;

                // Unmatched text, including an empty string, becomes Middle, the same default that
                // ConvertTo uses for unknown enum values.
                return MenuPosition.Middle;
            }

            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // This array sets the drop-down order, which need not match the switch order in
            // ConvertTo. Each entry must be the same key text that ConvertFrom tests, or picking
            // it would fall back to Middle.
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(new string[] { GlobalFile.Language.GetString("*DBReportMenuPosition_Middle"),
                                                                                                   GlobalFile.Language.GetString("*DBReportMenuPosition_Left"),
                                                                                                   GlobalFile.Language.GetString("*DBReportMenuPosition_Top"),
                                                                                                   GlobalFile.Language.GetString("*DBReportMenuPosition_Right"),
                                                                                                   GlobalFile.Language.GetString("*DBReportMenuPosition_Bottom"),
                                                                                                   GlobalFile.Language.GetString("*DBReportMenuPosition_Positionable")});
        }
    }
}
