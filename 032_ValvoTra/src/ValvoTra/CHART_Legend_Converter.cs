/*
 * Maps a stored integer legend setting to one of three localized display strings and back for
 * property grid editing. ConvertTo turns 0, 1 or 2 into text looked up by key in
 * GlobalFile.Language. ConvertFrom matches edited text against the same lookups. GetStandardValues
 * lists the three strings in index order, so a drop-down position equals its stored integer.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class CHART_Legend_Converter : TypeConverter
    {

        /// <summary>
        /// Returning true makes the grid offer the GetStandardValues strings as a drop-down list.
        /// </summary>
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // Only int values going to string are translated. Values outside 0 to 2 fall through
            // to the base converter and appear as the plain number.
            if (destinationType == typeof(string) && value is int)
            {
                int Text = Conversions.ToInteger(value);
                Feld Feld = (Feld_Dezimal)ValvoTra.My.MyProject.Forms.frmProperties.PropertyGrid.SelectedObject;
                switch (Text)
                {
                    case 0:
                        {
                            return GlobalFile.Language.GetString("*Legend_Show_No");
                        }

                    case 1:
                        {
                            return GlobalFile.Language.GetString("*Legend_Show_Percent");
                        }

                    case 2:
                        {
                            return GlobalFile.Language.GetString("*Legend_Show_Value");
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
                string Text = value.ToString();
                // The false argument selects binary, case-sensitive comparison with the current
                // language's text. Keys are tried in the order 0, 1, 2.
                if (Operators.ConditionalCompareObjectEqual(Text, GlobalFile.Language.GetString("*Legend_Show_No"), false))
                {
                    return 0;
                }
                else if (Operators.ConditionalCompareObjectEqual(Text, GlobalFile.Language.GetString("*Legend_Show_Percent"), false))
                {
                    return 1;
                }
                else if (Operators.ConditionalCompareObjectEqual(Text, GlobalFile.Language.GetString("*Legend_Show_Value"), false))
                {
                    return 2;
                }
                else
                {
                    // Unmatched text is handed back unchanged as a string instead of an int.
                    return value;
                }
            }
            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            string[] Text;
            // Array order must follow ConvertTo's numbering. Entry 0 is the text for 0, entry 1
            // for 1, and entry 2 for 2.
            Text = new[] { GlobalFile.Language.GetString("*Legend_Show_No"), GlobalFile.Language.GetString("*Legend_Show_Percent"), GlobalFile.Language.GetString("*Legend_Show_Value") };
            return new TypeConverter.StandardValuesCollection(Text);
        }
    }
}
