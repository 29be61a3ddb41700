/*
 * Maps a stored integer data type choice to one of three localized type names and back for
 * property grid editing. ConvertTo turns 0, 1 or 2 into text looked up by key in
 * GlobalFile.Language. ConvertFrom matches edited text against the same three lookups.
 * GetStandardValues returns them in that order, so the drop-down position equals the stored
 * integer.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class DatenTypAuswahlConverter : TypeConverter
    {

        /// <summary>
        /// Returning true lets the grid present the GetStandardValues names as a drop-down list.
        /// </summary>
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // Only int values going to string are translated. Integers other than 0, 1 and 2 reach
            // the base converter and show as plain numbers.
            if (destinationType == typeof(string) && value is int)
            {
                int WertText = Conversions.ToInteger(value);
                Feld Feld = (Feld_Dezimal)ValvoTra.My.MyProject.Forms.frmProperties.PropertyGrid.SelectedObject;
                switch (WertText)
                {
                    case 0:
                        {
                            return GlobalFile.Language.GetString("*VDFINTEGER");
                        }

                    case 1:
                        {
                            return GlobalFile.Language.GetString("*VDFDINT");
                        }

                    case 2:
                        {
                            return GlobalFile.Language.GetString("*VDFREAL");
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
                string WertText = value.ToString();
                // The false argument selects binary, case-sensitive comparison with the current
                // language's text. Keys are tried in the order 0, 1, 2.
                if (Operators.ConditionalCompareObjectEqual(WertText, GlobalFile.Language.GetString("*VDFINTEGER"), false))
                {
                    return 0;
                }
                else if (Operators.ConditionalCompareObjectEqual(WertText, GlobalFile.Language.GetString("*VDFDINT"), false))
                {
                    return 1;
                }
                else if (Operators.ConditionalCompareObjectEqual(WertText, GlobalFile.Language.GetString("*VDFREAL"), false))
                {
                    return 2;
                }
                else
                {
                    // Unmatched text is returned unchanged as a string rather than as an int.
                    return value;
                }
            }
            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            string[] Text;
            // Order must match ConvertTo. Entry 0 is the text for 0, entry 1 for 1, and entry 2
            // for 2.
            Text = new[] { GlobalFile.Language.GetString("*VDFINTEGER"), GlobalFile.Language.GetString("*VDFDINT"), GlobalFile.Language.GetString("*VDFREAL") };
            return new TypeConverter.StandardValuesCollection(Text);
        }
    }
}
