/*
 * Maps a stored two-valued write mode, 0 or 1, to a localized display string and back for property
 * grid editing. ConvertTo picks the text by value from GlobalFile.Language. ConvertFrom compares
 * edited text against the same two lookups. GetStandardValues lists both strings in index order,
 * so the drop-down position equals the stored integer.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class FeldGruppierungWriteModeConverter : TypeConverter
    {

        /// <summary>
        /// Returning true lets the grid offer the two GetStandardValues strings as a drop-down
        /// list.
        /// </summary>
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // Only int values going to string are translated. Any value other than 0 or 1 falls
            // through to the base converter and shows as a plain number.
            if (destinationType == typeof(string) && value is int)
            {
                int AnzeigeText = Conversions.ToInteger(value);
                switch (AnzeigeText)
                {
                    case 0:
                        {
                            return GlobalFile.Language.GetString("*FeldGruppierungWriteModeAbsolut");
                        }

                    case 1:
                        {
                            return GlobalFile.Language.GetString("*FeldGruppierungWriteModeProzentual");
                        }
                }
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
        {
            if (sourceType == typeof(string))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if (value is string)
            {
                Feld Feld = (Feld_Dezimal)ValvoTra.My.MyProject.Forms.frmProperties.PropertyGrid.SelectedObject;
                string AnzeigeText = value.ToString();
                // The false argument selects binary, case-sensitive comparison with the current
                // language's text. The text for 0 is tested first.
                if (Operators.ConditionalCompareObjectEqual(AnzeigeText, GlobalFile.Language.GetString("*FeldGruppierungWriteModeAbsolut"), false))
                {
                    return 0;
                }
                else if (Operators.ConditionalCompareObjectEqual(AnzeigeText, GlobalFile.Language.GetString("*FeldGruppierungWriteModeProzentual"), false))
                {
                    return 1;
                }
                else
                {
                    // Text matching neither string is returned unchanged as a string, not as an
                    // int.
                    return value;
                }
            }
            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            string[] Text;
            // Entry 0 is the text for 0 and entry 1 the text for 1, matching ConvertTo and
            // ConvertFrom.
            Text = new[] { GlobalFile.Language.GetString("*FeldGruppierungWriteModeAbsolut"), GlobalFile.Language.GetString("*FeldGruppierungWriteModeProzentual") };
            return new TypeConverter.StandardValuesCollection(Text);
        }
    }
}
