/*
 * Maps a stored integer property to one of three localized display strings and back, so that a
 * property grid shows named choices instead of a number. ConvertTo turns 0, 1 or 2 into text
 * looked up by key in GlobalFile.Language. ConvertFrom compares edited text against the same three
 * lookups. GetStandardValues supplies those strings in index order, so a list position matches its
 * stored integer.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class AnzeigeAlsConverter : TypeConverter
    {

        /// <summary>
        /// Returning true lets the grid offer the GetStandardValues strings as a drop-down list.
        /// </summary>
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // Only int values going to string are translated. Integers outside 0 to 2 fall through
            // the switch to the base converter, which shows the plain number.
            if (destinationType == typeof(string) && value is int)
            {
                int AnzeigeText = Conversions.ToInteger(value);
                Feld Feld = (Feld_Dezimal)ValvoTra.My.MyProject.Forms.frmProperties.PropertyGrid.SelectedObject;

                switch (AnzeigeText)
                {
                    case 0:
                        {
                            return GlobalFile.Language.GetString("*FPmitVZ");
                        }

                    case 1:
                        {
                            return GlobalFile.Language.GetString("*Gleitpkt");
                        }

                    case 2:
                        {
                            return GlobalFile.Language.GetString("*FPohneVZ");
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
                // The false argument selects binary, case-sensitive comparison against the current
                // language's text. Keys are tried in the order 0, 1, 2, so if two translations
                // were identical, the lower integer would win.
                if (Operators.ConditionalCompareObjectEqual(AnzeigeText, GlobalFile.Language.GetString("*FPmitVZ"), false))
                {
                    return 0;
                }
                else if (Operators.ConditionalCompareObjectEqual(AnzeigeText, GlobalFile.Language.GetString("*Gleitpkt"), false))
                {
                    return 1;
                }
                else if (Operators.ConditionalCompareObjectEqual(AnzeigeText, GlobalFile.Language.GetString("*FPohneVZ"), false))
                {
                    return 2;
                }
                else
                {
                    // Text that matches none of the three strings is returned unchanged as a
                    // string, not as an int.
                    return value;
                }
            }
            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            string[] Text;
            // Array order must match ConvertTo's numbering. Entry 0 is the text for value 0, entry
            // 1 for value 1, and entry 2 for value 2.
            Text = new[] { GlobalFile.Language.GetString("*FPmitVZ"), GlobalFile.Language.GetString("*Gleitpkt"), GlobalFile.Language.GetString("*FPohneVZ") };
            return new TypeConverter.StandardValuesCollection(Text);
        }
    }
}
