/*
 * Maps a stored integer chart type, 0 to 7, to a localized display string and back for property
 * grid editing. ConvertTo picks one of eight language keys by value. ConvertFrom compares edited
 * text against the same eight lookups in the same order. GetStandardValues lists the strings so
 * that each list position equals the integer it stands for. Adding a chart type means extending
 * all three methods with the same key and number.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class CHART_TYP_Converter : TypeConverter
    {

        /// <summary>
        /// Returning true makes the grid show the GetStandardValues strings as a drop-down list.
        /// </summary>
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // Only int values going to string are translated. Any integer outside 0 to 7 falls
            // through the switch to the base converter, which shows the plain number.
            if (destinationType == typeof(string) && value is int)
            {
                int Text = Conversions.ToInteger(value);
                Feld Feld = (Feld_Dezimal)ValvoTra.My.MyProject.Forms.frmProperties.PropertyGrid.SelectedObject;
                switch (Text)
                {
                    // Values 0 and 1 select the two round chart kinds. Values 2 to 7 select the
                    // bar variants, whose key names give their layout.
                    case 0:
                        {
                            return GlobalFile.Language.GetString("*ChartType_PIE");
                        }

                    case 1:
                        {
                            return GlobalFile.Language.GetString("*ChartType_RING");
                        }

                    case 2:
                        {
                            return GlobalFile.Language.GetString("*ChartType_BAR_ONE_vertical");
                        }

                    case 3:
                        {
                            return GlobalFile.Language.GetString("*ChartType_BAR_ONE_horizontal");
                        }

                    case 4:
                        {
                            return GlobalFile.Language.GetString("*ChartType_BAR_Bottom_Top");
                        }

                    case 5:
                        {
                            return GlobalFile.Language.GetString("*ChartType_BAR_Top_Bottom");
                        }

                    case 6:
                        {
                            return GlobalFile.Language.GetString("*ChartType_BAR_Left_Right");
                        }

                    case 7:
                        {
                            return GlobalFile.Language.GetString("*ChartType_BAR_Right_Left");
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
                // The false argument selects binary, case-sensitive comparison against the current
                // language's text. Keys are tried from 0 upward, so if two translations were
                // identical, the lower integer would be returned.
                if (Operators.ConditionalCompareObjectEqual(Text, GlobalFile.Language.GetString("*ChartType_PIE"), false))
                {
                    return 0;
                }
                else if (Operators.ConditionalCompareObjectEqual(Text, GlobalFile.Language.GetString("*ChartType_RING"), false))
                {
                    return 1;
                }
                else if (Operators.ConditionalCompareObjectEqual(Text, GlobalFile.Language.GetString("*ChartType_BAR_ONE_vertical"), false))
                {
                    return 2;
                }
                else if (Operators.ConditionalCompareObjectEqual(Text, GlobalFile.Language.GetString("*ChartType_BAR_ONE_horizontal"), false))
                {
                    return 3;
                }
                else if (Operators.ConditionalCompareObjectEqual(Text, GlobalFile.Language.GetString("*ChartType_BAR_Bottom_Top"), false))
                {
                    return 4;
                }
                else if (Operators.ConditionalCompareObjectEqual(Text, GlobalFile.Language.GetString("*ChartType_BAR_Top_Bottom"), false))
                {
                    return 5;
                }
                else if (Operators.ConditionalCompareObjectEqual(Text, GlobalFile.Language.GetString("*ChartType_BAR_Left_Right"), false))
                {
                    return 6;
                }
                else if (Operators.ConditionalCompareObjectEqual(Text, GlobalFile.Language.GetString("*ChartType_BAR_Right_Left"), false))
                {
                    return 7;
                }
                else
                {
                    // Text that matches none of the eight strings is returned unchanged as a
                    // string, not as an int.
                    return value;
                }
            }
            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            string[] Text;
            // Array position must equal ConvertTo's numbering. For example, entry 2 is the
            // vertical single bar text, matching case 2 in ConvertTo and the return of 2 in
            // ConvertFrom.
            Text = new[] { GlobalFile.Language.GetString("*ChartType_PIE"), GlobalFile.Language.GetString("*ChartType_RING"), GlobalFile.Language.GetString("*ChartType_BAR_ONE_vertical"), GlobalFile.Language.GetString("*ChartType_BAR_ONE_horizontal"), GlobalFile.Language.GetString("*ChartType_BAR_Bottom_Top"), GlobalFile.Language.GetString("*ChartType_BAR_Top_Bottom"), GlobalFile.Language.GetString("*ChartType_BAR_Left_Right"), GlobalFile.Language.GetString("*ChartType_BAR_Right_Left") };
            return new TypeConverter.StandardValuesCollection(Text);
        }
    }
}
